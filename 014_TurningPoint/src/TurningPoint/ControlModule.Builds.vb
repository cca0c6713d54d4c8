' Builds an ordered list of animation build steps for one slide in the shared m_aBuilds list, and
' locks or unlocks window redraw while that work runs. Each entry in the list names the shape, or
' joined shapes, that one step shows. CheckTimeline reads the timeline sequences of the slide's
' master and then of the slide itself. CountBuilds walks the per-shape AnimationSettings of the
' presentation's slide master and then of the slide, calling CountIndentLevels for placeholder
' text and CountChartBuilds for Graph charts. Both builders clear m_aBuilds and reset
' m_iBuildCount first, so only the last call's result remains, while the two write-only properties
' switch redraw through the Win32 LockWindowUpdate call.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Collections
Imports PPExcel = Microsoft.Office.Interop.Excel
Imports PPGraph = Microsoft.Office.Interop.Graph
Imports PPSlide = Microsoft.Office.Interop.PowerPoint.Slide
Imports PPShape = Microsoft.Office.Interop.PowerPoint.Shape
Imports PPOutlook = Microsoft.Office.Interop.Outlook
Imports PPWord = Microsoft.Office.Interop.Word
Imports Microsoft.Win32

Namespace TurningPoint
Partial Module ControlModule
    
    ''' <summary>
    ''' Fills m_aBuilds with one entry per step: an on-click or after-previous effect opens a new
    ''' entry, and a with-previous effect is joined to the last entry with '+'. Master effects are
    ''' read first and carry an 'M_' prefix, so they come before the slide's own. Example: A on
    ''' click, B with previous, C after previous gives 'A+B' then 'C'.
    ''' </summary>
    Public Sub CheckTimeline(ByVal iCurIndex As Integer)
        Dim pEffect As PowerPoint.Effect
        Dim sShapeName As String
        ' Clearing here makes the list describe only slide iCurIndex; m_iBuildCount is reset but
        ' not counted up in this method.
        m_aBuilds.Clear()
        m_iBuildCount = 0
        ' An error while reading the master sequence ends that pass silently and keeps the entries
        ' added so far; the slide pass has its own Try, so it still runs.
        Try
            For Each pEffect In _
                PPApp.ActivePresentation.Slides(iCurIndex).Master.TimeLine.MainSequence
                If Not (pEffect.Shape Is Nothing) Then
                    ' The prefix keeps master entries distinct from a slide shape that has the
                    ' same name.
                    sShapeName = "M_" & pEffect.Shape.Name
                Else
                    ' An effect with no shape still takes a step, under the name 'Unknown'.
                    sShapeName = "M_" & "Unknown"
                End If
                With pEffect.Timing
                    ' Trigger types not listed here, such as a click on a shape, add nothing to
                    ' the list.
                    Select Case .TriggerType
                        Case PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious
                            m_aBuilds.Add(sShapeName)
                        Case PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious
                            ' A with-previous effect at the very start has nothing to join, so it
                            ' opens its own entry.
                            If m_aBuilds.Count = 0 Then
                                m_aBuilds.Add(sShapeName)
                            Else
                                m_aBuilds.Item(m_aBuilds.Count - 1) += "+" & sShapeName
                            End If
                    End Select
                End With
            Next
        Catch ex As Exception
        End Try
        ' Slide effects are appended after the master entries, without a prefix and under the same
        ' joining rules. Because the list is not cleared between passes, a first slide effect set
        ' to with-previous joins the last master entry when one exists.
        Try
            For Each pEffect In PPApp.ActivePresentation.Slides(iCurIndex).TimeLine.MainSequence
                If Not (pEffect.Shape Is Nothing) Then
                    sShapeName = pEffect.Shape.Name
                Else
                    sShapeName = "Unknown"
                End If
                With pEffect.Timing
                    Select Case .TriggerType
                        Case PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious
                            m_aBuilds.Add(sShapeName)
                        Case PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious
                            If m_aBuilds.Count = 0 Then
                                m_aBuilds.Add(sShapeName)
                            Else
                                m_aBuilds.Item(m_aBuilds.Count - 1) += "+" & sShapeName
                            End If
                    End Select
                End With
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds m_aBuilds from the AnimationSettings model: master shapes are visited in
    ''' AnimationOrder 1, 2, 3 and so on, then the slide's shapes in the same way, and each shape
    ''' adds one entry per step it takes. Steps come from a background pass, from text paragraphs or
    ''' indent levels, or from chart elements. The walk stops at the first order number that no
    ''' animated shape has, so a gap in the numbering leaves out every later shape.
    ''' </summary>
    Public Sub CountBuilds(ByVal iCurIndex As Integer)
        Dim pShape As PowerPoint.Shape
        Dim iAnimCount As Integer
        Dim iCurAnim As Integer
        Dim bFound As Boolean
        Dim bIsNotTextBox As Boolean
        Dim lCurLine As Integer
        Dim iPasses As Integer
        Dim lCount As Integer
        Dim lItem As Integer

        iAnimCount = 0
        m_aBuilds.Clear()
        m_iBuildCount = 0
        ' This count only decides whether the ordered walk is needed; it is reset to 0 before the
        ' walk starts.
        For lItem = 1 To PPApp.ActivePresentation.SlideMaster.Shapes.Count
            If PPApp.ActivePresentation.SlideMaster.Shapes(lItem).AnimationSettings.Animate = MsoTriState.msoTrue Then
                iAnimCount += 1
            End If
        Next
        If iAnimCount Then
            iAnimCount = 0
            iCurAnim = 1
            bFound = True
            ' Each pass looks for the shape whose AnimationOrder equals iCurAnim, adds its steps,
            ' then leaves the For and starts over with the next order number; a pass that finds no
            ' match ends the loop.
            Do While bFound
                bFound = False

                For Each pShape In PPApp.ActivePresentation.SlideMaster.Shapes
                    iPasses = 0
                    If pShape.AnimationSettings.Animate = MsoTriState.msoTrue Then
                        If pShape.AnimationSettings.AnimationOrder = iCurAnim Then
                            ' A placeholder gets a background step only when background animation
                            ' is on and its line or fill is visible. In that case an all-levels
                            ' text effect adds no second step.
                            If pShape.Type = MsoShapeType.msoPlaceholder Then
                                bIsNotTextBox = False
                                If pShape.AnimationSettings.AnimateBackground = MsoTriState.msoTrue Then
                                    If pShape.Line.Visible = MsoTriState.msoTrue Or pShape.Fill.Visible = MsoTriState.msoTrue Then
                                        iPasses += 1
                                        bIsNotTextBox = True
                                    End If
                                End If
                                Select Case pShape.AnimationSettings.TextLevelEffect
                                    Case PowerPoint.PpTextLevelEffect.ppAnimateByAllLevels
                                        If Not bIsNotTextBox Then iPasses += 1

                                    Case Else
                                        ' Body placeholders count only paragraphs down to the
                                        ' chosen level: by second level over paragraphs at levels
                                        ' 1, 2 and 3 gives 2 steps. Titles get one step per
                                        ' paragraph.
                                        If pShape.PlaceholderFormat.Type <> PowerPoint.PpPlaceholderType.ppPlaceholderTitle Then
                                            iPasses += CountIndentLevels(pShape)
                                        Else
                                            iPasses += pShape.TextFrame.TextRange.Paragraphs(, ).Count
                                        End If
                                End Select
                                ' iPasses can be 0 here, for example a body placeholder with text
                                ' animation off and no background step, and then the shape adds no
                                ' entry.
                                For lCount = 1 To iPasses
                                    m_aBuilds.Add(pShape.Name)
                                    iAnimCount += 1
                                Next
                            ElseIf pShape.Type = MsoShapeType.msoEmbeddedOLEObject Then
                                ' An embedded object whose ProgID contains 'MSGraph' gets one
                                ' entry per chart step from CountChartBuilds; any other embedded
                                ' object is a single step.
                                If pShape.Type = MsoShapeType.msoChart Or InStr(pShape.OLEFormat.ProgID, "MSGraph", CompareMethod.Binary) <> 0 Then


                                    iPasses = CountChartBuilds(pShape)
                                    For lCount = 1 To iPasses
                                        m_aBuilds.Add(pShape.Name)
                                        iAnimCount += 1
                                    Next
                                Else
                                    m_aBuilds.Add(pShape.Name)
                                    iAnimCount += 1
                                End If
                            ElseIf pShape.Name = "CountdownNew" Or pShape.Name = "ResponseCounter" Or pShape.Name = "AnswerNow" _
                                Or pShape.Name = "TPLastEvent" Or pShape.Name = "TPCDSoundEvent" Then
                                ' Shapes with these fixed names always count as exactly one step,
                                ' whatever their text or background settings.
                                m_aBuilds.Add(pShape.Name)
                                iAnimCount += 1
                            Else
                                ' Here the background step applies to placeholders, text boxes and
                                ' autoshapes only when a line or fill is visible, and any other
                                ' shape type always takes one. Unlike placeholders, a text effect
                                ' other than all-levels adds one step per paragraph regardless of
                                ' indent level.
                                bIsNotTextBox = False
                                If pShape.AnimationSettings.AnimateBackground = MsoTriState.msoTrue Then
                                    Select Case pShape.Type
                                        Case MsoShapeType.msoPlaceholder, MsoShapeType.msoTextBox, MsoShapeType.msoAutoShape
                                            If pShape.Line.Visible = MsoTriState.msoTrue Or pShape.Fill.Visible = MsoTriState.msoTrue Then
                                                m_aBuilds.Add(pShape.Name)
                                                iAnimCount += 1
                                                bIsNotTextBox = True
                                            End If
                                        Case Else
                                            m_aBuilds.Add(pShape.Name)
                                            iAnimCount += 1
                                            bIsNotTextBox = True
                                    End Select
                                End If
                                Select Case pShape.AnimationSettings.TextLevelEffect
                                    Case PowerPoint.PpTextLevelEffect.ppAnimateByAllLevels
                                        If Not bIsNotTextBox Then
                                            m_aBuilds.Add(pShape.Name)
                                            iAnimCount += 1
                                        End If
                                    Case Else
                                        ' With both arguments omitted, Paragraphs covers the whole
                                        ' text, so Count is the number of paragraphs: 3 paragraphs
                                        ' add 3 entries.
                                        For lCount = 1 To pShape.TextFrame.TextRange.Paragraphs(, ).Count
                                            m_aBuilds.Add(pShape.Name)
                                            iAnimCount += 1
                                        Next
                                End Select
                            End If
                            bFound = True
                            iCurAnim += 1

                            ' lCurLine keeps the running step count after the last shape placed.
                            ' It later seeds the slide walk, so the slide count continues from the
                            ' master total.
                            lCurLine = iAnimCount
                            Exit For
                        End If
                    End If
                Next 'shape
            Loop
        End If

        ' If no master shape was animated, lCurLine was never set and the slide count starts at 0.
        lItem = lCurLine
        iAnimCount = 0
        For iCurAnim = 1 To PPApp.ActivePresentation.Slides(iCurIndex).Shapes.Count
            If PPApp.ActivePresentation.Slides(iCurIndex).Shapes(iCurAnim).Name = "TPChart" Then
                bIsNotTextBox = True
            End If
            ' Only a nonzero count of animated slide shapes leads into the walk below.
            If PPApp.ActivePresentation.Slides(iCurIndex).Shapes(iCurAnim).AnimationSettings.Animate = MsoTriState.msoTrue Then
                iAnimCount += 1
            End If
        Next

        If iAnimCount Then
            ' The slide walk repeats the master rules and appends to the same list, so m_aBuilds
            ' holds the master steps first.
            iAnimCount = lItem
            iCurAnim = 1
            bFound = True
            Do While bFound
                bFound = False
                For Each pShape In PPApp.ActivePresentation.Slides(iCurIndex).Shapes
                    iPasses = 0
                    If pShape.AnimationSettings.Animate = MsoTriState.msoTrue Then
                        If pShape.AnimationSettings.AnimationOrder = iCurAnim Then
                            If pShape.Type = MsoShapeType.msoPlaceholder Then
                                bIsNotTextBox = False
                                If pShape.AnimationSettings.AnimateBackground = MsoTriState.msoTrue Then
                                    If pShape.Line.Visible = MsoTriState.msoTrue Or pShape.Fill.Visible = MsoTriState.msoTrue Then
                                        iPasses += 1
                                        bIsNotTextBox = True
                                    End If
                                End If
                                Select Case pShape.AnimationSettings.TextLevelEffect
                                    Case PowerPoint.PpTextLevelEffect.ppAnimateByAllLevels
                                        If Not bIsNotTextBox Then iPasses += 1

                                    Case Else
                                        If pShape.PlaceholderFormat.Type <> PowerPoint.PpPlaceholderType.ppPlaceholderTitle Then
                                            iPasses += CountIndentLevels(pShape)
                                        Else
                                            iPasses += pShape.TextFrame.TextRange.Paragraphs(, ).Count
                                        End If
                                End Select
                                For lCount = 1 To iPasses
                                    m_aBuilds.Add(pShape.Name)
                                    iAnimCount += 1
                                Next
                            ElseIf pShape.Type = MsoShapeType.msoEmbeddedOLEObject Then
                                If pShape.Type = MsoShapeType.msoChart Or InStr(pShape.OLEFormat.ProgID, "MSGraph", CompareMethod.Binary) <> 0 Then
                                    iPasses = CountChartBuilds(pShape)
                                    ' Unlike the master walk, a Graph chart that reports 0 steps
                                    ' still adds one entry here, so the shape still appears in the
                                    ' list.
                                    If iPasses > 0 Then
                                        For lCount = 1 To iPasses
                                            m_aBuilds.Add(pShape.Name)
                                            iAnimCount += 1
                                        Next
                                    Else
                                        m_aBuilds.Add(pShape.Name)
                                    End If
                                Else
                                    m_aBuilds.Add(pShape.Name)
                                    iAnimCount += 1
                                End If
                            ElseIf pShape.Name = "CountdownNew" Or pShape.Name = "ResponseCounter" Or pShape.Name = "AnswerNow" _
                                    Or pShape.Name = "TPLastEvent" Or pShape.Name = "TPCDSoundEvent" Then
                                m_aBuilds.Add(pShape.Name)
                                iAnimCount += 1
                            Else
                                bIsNotTextBox = False
                                If pShape.AnimationSettings.AnimateBackground = MsoTriState.msoTrue Then
                                    Select Case pShape.Type
                                        Case MsoShapeType.msoPlaceholder, MsoShapeType.msoTextBox, MsoShapeType.msoAutoShape
                                            If pShape.Line.Visible = MsoTriState.msoTrue Or pShape.Fill.Visible = MsoTriState.msoTrue Then
                                                m_aBuilds.Add(pShape.Name)
                                                iAnimCount += 1
                                                bIsNotTextBox = True
                                            End If
                                        Case Else
                                            m_aBuilds.Add(pShape.Name)
                                            iAnimCount += 1
                                            bIsNotTextBox = True
                                    End Select
                                End If
                                Select Case pShape.AnimationSettings.TextLevelEffect
                                    Case PowerPoint.PpTextLevelEffect.ppAnimateByAllLevels
                                        If Not bIsNotTextBox Then
                                            m_aBuilds.Add(pShape.Name)
                                            iAnimCount += 1
                                        End If
                                    Case Else
                                        For lCount = 1 To pShape.TextFrame.TextRange.Paragraphs(, ).Count
                                            m_aBuilds.Add(pShape.Name)
                                            iAnimCount += 1
                                        Next
                                End Select
                            End If
                            bFound = True
                            iCurAnim += 1

                            lCurLine = iAnimCount
                            Exit For
                        End If
                    End If
                Next 'shape
            Loop
        End If
        ' Dropping the reference releases the last shape object kept from the loops.
        pShape = Nothing
    End Sub
    ''' <summary>
    ''' Counts the build steps of a placeholder's text from its TextLevelEffect. Paragraphs are
    ''' tallied by indent level 1 to 5 in iLevel, with index 0 unused, and building by level N
    ''' counts every paragraph at levels 1 through N. Example: levels 1, 2, 2, 3, 1 built by second
    ''' level gives 2 + 2 = 4. All levels gives 1, and any effect not listed, such as none, gives 0.
    ''' </summary>
    Public Function CountIndentLevels(ByVal oShape As PowerPoint.Shape) As Integer
        Dim nLevel As Integer
        Dim iCount As Integer
        Dim iLevel(5) As Integer
        Dim iTotal As Integer

        For iCount = 1 To oShape.TextFrame.TextRange.Paragraphs(, ).Count
            nLevel = oShape.TextFrame.TextRange.Paragraphs(iCount).IndentLevel
            ' Indent levels outside 1 to 5 are not tallied and so never add a step.
            Select Case nLevel
                Case 1 : iLevel(1) += 1
                Case 2 : iLevel(2) += 1
                Case 3 : iLevel(3) += 1
                Case 4 : iLevel(4) += 1
                Case 5 : iLevel(5) += 1
            End Select
        Next
        iTotal = 0
        Select Case oShape.AnimationSettings.TextLevelEffect
            Case PowerPoint.PpTextLevelEffect.ppAnimateByAllLevels
                iTotal = 1
            Case PowerPoint.PpTextLevelEffect.ppAnimateByFirstLevel
                iTotal += iLevel(1)
            Case PowerPoint.PpTextLevelEffect.ppAnimateBySecondLevel
                iTotal += iLevel(1) + iLevel(2)
            Case PowerPoint.PpTextLevelEffect.ppAnimateByThirdLevel
                iTotal += iLevel(1) + iLevel(2) + iLevel(3)
            Case PowerPoint.PpTextLevelEffect.ppAnimateByFourthLevel
                iTotal += iLevel(1) + iLevel(2) + iLevel(3) + iLevel(4)
            Case PowerPoint.PpTextLevelEffect.ppAnimateByFifthLevel
                iTotal += iLevel(1) + iLevel(2) + iLevel(3) + iLevel(4) + iLevel(5)
        End Select
        CountIndentLevels = iTotal
    End Function
    ''' <summary>
    ''' Returns how many steps a Graph chart's animation takes, based on its ChartUnitEffect, plus
    ''' one for the background when that is animated and the effect is not mixed. Example: 3 series
    ''' of 4 points give 12 by category or series elements, 4 by category and 3 by series, each plus
    ''' one with the background.
    ''' </summary>
    Public Function CountChartBuilds(ByVal oShape As PowerPoint.Shape) As Integer
        Dim lStart As Integer
        Dim lSeries As Integer
        Dim iCount As Integer
        Dim oChart As Object  'Graph._Chart
        Dim bCultureChanged As Boolean

        ' SetCulture's result records whether the culture was switched, so RestoreCulture at the
        ' end runs only when it was.
        bCultureChanged = SetCulture()
        iCount = 0
        ' oChart is declared as Object, so every chart member used below is resolved at run time.
        oChart = oShape.OLEFormat.Object
        Select Case oShape.AnimationSettings.ChartUnitEffect
            ' Category elements count every point across all chart groups. Plain category is one
            ' step a category, which is the point count of a series.
            Case PowerPoint.PpChartUnitEffect.ppAnimateByCategoryElements
                For lStart = 1 To oChart.ChartGroups.Count
                    For lSeries = 1 To oChart.ChartGroups(lStart).SeriesCollection.Count
                        iCount += oChart.ChartGroups(lStart).SeriesCollection(lSeries).Points.Count
                    Next
                Next
               
            Case PowerPoint.PpChartUnitEffect.ppAnimateBySeriesElements
                ' Each point of each series is one step: 2 series of 4 points give 8.
                For lStart = 1 To oChart.SeriesCollection.Count
                    iCount += oChart.SeriesCollection(lStart).Points.Count
                Next

            Case PowerPoint.PpChartUnitEffect.ppAnimateByCategory
                For lStart = 1 To oChart.SeriesCollection.Count
                    ' Taking the maximum means series of unequal length, for example 3 and 5
                    ' points, give 5 steps.
                    iCount = Math.Max(iCount, oChart.SeriesCollection(lStart).Points.Count)
                Next

            Case PowerPoint.PpChartUnitEffect.ppAnimateBySeries
                iCount += oChart.SeriesCollection.Count

            Case PowerPoint.PpChartUnitEffect.ppAnimateChartMixed
                iCount += 1
                            
        End Select

        ' The mixed effect already counts as a single step, so only the other effects take an
        ' extra step for the background.
        If oShape.AnimationSettings.AnimateBackground = MsoTriState.msoTrue And oShape.AnimationSettings.ChartUnitEffect <> PowerPoint.PpChartUnitEffect.ppAnimateChartMixed Then
            iCount += 1
        End If

        CountChartBuilds = iCount

        ' The count is assigned before the chart's application is updated and quit and the chart
        ' reference is dropped.
        oChart.Application.Update()
        oChart.Application.Quit()
        oChart = Nothing
        If bCultureChanged Then RestoreCulture()
    End Function
    ''' <summary>
    ''' Setting False locks redraw of the slide show window, which is found by its window class
    ''' 'screenClass'; setting True releases the lock. LockWindowUpdate allows one locked window at
    ''' a time and unlocks when given 0, so True releases whatever window is locked, including one
    ''' locked by ShowScreenUpdating. LhWnd is Static, so the handle outlives the call, and it is
    ''' cleared on release.
    ''' </summary>
    Public WriteOnly Property ShowSlideShowScreenUpdating() As Boolean
        Set(ByVal Value As Boolean)
            Static LhWnd As Long
            Dim sClassName As String
            If Value = False Then
                ' We don't want screen updating so find the window and lock it.
                sClassName = "screenClass"
                LhWnd = FindWindow(sClassName, 0)
                ' If no such window exists or the lock is refused, the property returns without
                ' locking anything.
                If LhWnd = 0 Then Exit Property
                If LockWindowUpdate(LhWnd) = 0 Then Exit Property
            Else
                LockWindowUpdate(0)
                LhWnd = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting False locks redraw of the main PowerPoint frame window, whose class name depends on
    ''' the running version. Setting True releases the single system-wide lock in the same way as
    ''' ShowSlideShowScreenUpdating.
    ''' </summary>
    Public WriteOnly Property ShowScreenUpdating() As Boolean
        Set(ByVal Value As Boolean)
            Static LhWnd As Long
            Dim sClassName As String
            Dim sVersion As String
            If Value = False Then
                ' We don't want screen updating so find the window and lock it.
                ' Add code below for new versions off PowerPoint as they are released.
                sVersion = PPApp.Version.ToString.Substring(0, 2)
                If sVersion = "9." Then
                    sClassName = "PP9FrameClass"
                    LhWnd = FindWindow(sClassName, 0)
                ElseIf sVersion = "10" Then
                    sClassName = "PP10FrameClass"
                    LhWnd = FindWindow(sClassName, 0)
                ElseIf sVersion = "11" Then
                    sClassName = "PP11FrameClass"
                    LhWnd = FindWindow(sClassName, 0)
                ElseIf sVersion = "12" Then
                    sClassName = "PP12FrameClass"
                    LhWnd = FindWindow(sClassName, 0)
                Else
                    Exit Property
                End If

                ' If something went wrong on this end just get out,
                If LhWnd = 0 Then Exit Property

                ' A refused lock leaves LhWnd holding the found handle, although nothing is
                ' locked.
                If LockWindowUpdate(LhWnd) = 0 Then Exit Property
            Else
                LockWindowUpdate(0)
                LhWnd = 0
            End If
        End Set
    End Property

End Module
End Namespace
