' Adds the add-in's commands to PowerPoint's built-in right-click menus. Slide-level commands
' (default correct and incorrect value, demote, demographic, priority ranking, number of
' responses) go to the thumbnail, "Slide Sorter" and "Frames" menus. Answer-value commands go to
' the "Shapes" and "Spelling" menus, and countdown-sound commands go to "Shapes" alone.
' BuildRightClickItems calls DeleteRightClickItems first, then stores each new control in a field
' of the partial class ToolBarMenus, so other members can reach it by that field. Every control is
' created hidden, and the thumbnail menu's name is picked from the host's version string.
Imports TurningPoint.FileFormats
Imports System.Windows.Forms
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports MSGraph = Microsoft.Office.Interop.Graph
Imports System.Timers


Namespace TurningPoint
Partial Public Class ToolBarMenus

#Region "Other Right Click"
    '*******************************************************************
    '*********       Other Right Click          ************************       
    '*******************************************************************
    Sub BuildRightClickItems()
        ' DeleteRightClickItems runs before any control is added, so nothing it removes can be a
        ' control built by this call; each Add below always appends a new control to its menu.
        DeleteRightClickItems()
        ' Val reads the leading number of the version string, so "10.0" gives 10 and takes the
        ' "Thumbnails" menu. This test is repeated before every thumbnail-menu control rather than
        ' stored once.
        If Val(PPApp.Version) > 9 Then
            'Set the default correct value
            btnSetDefCorVal1 = PPApp.CommandBars("Thumbnails").Controls.Add(1)
        Else
            ' A version string such as "9.0" gives 9, which is not above 9, so the control goes to
            ' the "Slide Miniature" menu instead.
            btnSetDefCorVal1 = PPApp.CommandBars("Slide Miniature").Controls.Add(1)
        End If

        ' Each slide-level command is added three times, to the thumbnail, "Slide Sorter" and
        ' "Frames" context menus, because each menu holds its own control. The three copies are
        ' kept alike in face, caption and grouping.
        btnSetDefCorVal1.FaceId = 1087
        ' The caption shown in the menu comes from DISPLAYTEXT with a text key, while
        ' DescriptionText is always the fixed English literal on the next line.
        btnSetDefCorVal1.Caption = DISPLAYTEXT("TBar-SetDefaultCor")
        btnSetDefCorVal1.DescriptionText = "Set Default Correct Value"
        ' BeginGroup asks Office to draw a separator above this item, setting the block of
        ' answer-value commands apart from the menu's built-in items.
        btnSetDefCorVal1.BeginGroup = True
        ' Every control built here starts hidden, so the context menus look unchanged until
        ' something sets Visible to True on the stored field.
        btnSetDefCorVal1.Visible = False

        ' The "Slide Sorter" and "Frames" copies need no version test, because those menu names
        ' are used for every version.
        btnSetDefCorVal2 = PPApp.CommandBars("Slide Sorter").Controls.Add(1)
        btnSetDefCorVal2.FaceId = 1087
        btnSetDefCorVal2.Caption = DISPLAYTEXT("TBar-SetDefaultCor")
        btnSetDefCorVal2.DescriptionText = "Set Default Correct Value"
        btnSetDefCorVal2.BeginGroup = True
        btnSetDefCorVal2.Visible = False

        btnSetDefCorVal3 = PPApp.CommandBars("Frames").Controls.Add(1)
        btnSetDefCorVal3.FaceId = 1087
        btnSetDefCorVal3.Caption = DISPLAYTEXT("TBar-SetDefaultCor")
        btnSetDefCorVal3.DescriptionText = "Set Default Correct Value"
        btnSetDefCorVal3.BeginGroup = True
        btnSetDefCorVal3.Visible = False

        'Set the default incorrect value
        If Val(PPApp.Version) > 9 Then
            ' The default incorrect value gets the same thumbnail menu choice as the correct
            ' value, from the same version test.
            btnSetDefICorVal1 = PPApp.CommandBars("Thumbnails").Controls.Add(1)
        Else
            btnSetDefICorVal1 = PPApp.CommandBars("Slide Miniature").Controls.Add(1)
        End If

        ' BeginGroup is not set here, unlike on the correct-value item, so no separator is
        ' requested between the correct and incorrect pair.
        btnSetDefICorVal1.FaceId = 1088
        btnSetDefICorVal1.Caption = DISPLAYTEXT("TBar-SetDefaultIncor")
        btnSetDefICorVal1.DescriptionText = "Set Default Incorrect Value"
        btnSetDefICorVal1.Visible = False

        btnSetDefICorVal2 = PPApp.CommandBars("Slide Sorter").Controls.Add(1)
        btnSetDefICorVal2.FaceId = 1088
        btnSetDefICorVal2.Caption = DISPLAYTEXT("TBar-SetDefaultIncor")
        btnSetDefICorVal2.DescriptionText = "Set Default Incorrect Value"
        btnSetDefICorVal2.Visible = False

        btnSetDefICorVal3 = PPApp.CommandBars("Frames").Controls.Add(1)
        btnSetDefICorVal3.FaceId = 1088
        btnSetDefICorVal3.Caption = DISPLAYTEXT("TBar-SetDefaultIncor")
        btnSetDefICorVal3.DescriptionText = "Set Default Incorrect Value"
        btnSetDefICorVal3.Visible = False

        'Set the correct and incorrect
        btnSetCorrect = PPApp.CommandBars("Shapes").Controls.Add(1)
        ' The shape-level "Set as Correct" and "Set as Incorrect" reuse faces 1087 and 1088 from
        ' the slide-level default items. The "Shapes" menu gets a single control per command,
        ' since only one menu is involved.
        btnSetCorrect.FaceId = 1087
        btnSetCorrect.Caption = DISPLAYTEXT("TBar-SetCorrect")
        btnSetCorrect.DescriptionText = "Set as Correct"
        btnSetCorrect.BeginGroup = True
        btnSetCorrect.Visible = False

        btnSetIncorrect = PPApp.CommandBars("Shapes").Controls.Add(1)

        btnSetIncorrect.FaceId = 1088
        btnSetIncorrect.Caption = DISPLAYTEXT("TBar-SetIncorrect")
        btnSetIncorrect.DescriptionText = "Set as Incorrect"
        btnSetIncorrect.Visible = False

    
        ' The point, clear and clear-all items follow the correct/incorrect pair in the same
        ' "Shapes" menu, in the order they are added here.
        btnSetPoints = PPApp.CommandBars("Shapes").Controls.Add(1)
        btnSetPoints.FaceId = 1089
        btnSetPoints.Caption = DISPLAYTEXT("TBar-SetPoint")
        btnSetPoints.DescriptionText = "Set Point Value"
        btnSetPoints.Visible = False

        btnSetNoValue = PPApp.CommandBars("Shapes").Controls.Add(1)
        btnSetNoValue.FaceId = 358
        btnSetNoValue.Caption = DISPLAYTEXT("TBar-ClrVals")
        btnSetNoValue.DescriptionText = "Clear Answer Value"
        btnSetNoValue.Visible = False

        btnResetValues = PPApp.CommandBars("Shapes").Controls.Add(1)
        btnResetValues.FaceId = 1964
        btnResetValues.Caption = DISPLAYTEXT("TBar-ClrAllVals")
        btnResetValues.DescriptionText = "Clear All Answer Values"
        ' "Clear All Answer Values" starts its own group, so a separator divides it from the
        ' single-shape commands above it.
        btnResetValues.BeginGroup = True
        btnResetValues.Visible = False

        ' Only the controls from here on are inside this Try. A failure while building the
        ' default-value or "Shapes" items above propagates to the caller, while a failure below
        ' shows a message and skips every later control. Controls already added stay in their
        ' menus.
        Try
            'Slide based demote
            If Val(PPApp.Version) > 9 Then
                btnDemote1 = PPApp.CommandBars("Thumbnails").Controls.Add(1)
            Else
                btnDemote1 = PPApp.CommandBars("Slide Miniature").Controls.Add(1)
            End If

            Try
                ' If the host rejects face 7992 with an exception, the Catch picks 4356 when Val
                ' of the version is above 9 (for example 10 from "10.0"), otherwise 184.
                btnDemote1.FaceId = 7992
            Catch ex As Exception
                If Val(PPApp.Version) > 9 Then
                    btnDemote1.FaceId = 4356
                Else
                    btnDemote1.FaceId = 184
                End If
            End Try
            btnDemote1.Caption = DISPLAYTEXT("TBar-Demote")
            btnDemote1.DescriptionText = "Demote Slide"
            btnDemote1.BeginGroup = True
            btnDemote1.Visible = False

            btnDemote2 = PPApp.CommandBars("Slide Sorter").Controls.Add(1)
            Try
                ' Same fallback as the thumbnail copy, so all three demote items get the same face
                ' on a given host.
                btnDemote2.FaceId = 7992
            Catch ex As Exception
                If Val(PPApp.Version) > 9 Then
                    btnDemote2.FaceId = 4356
                Else
                    btnDemote2.FaceId = 184
                End If
            End Try
            btnDemote2.Caption = DISPLAYTEXT("TBar-Demote")
            btnDemote2.DescriptionText = "Demote Slide"
            btnDemote2.BeginGroup = True
            btnDemote2.Visible = False

            btnDemote3 = PPApp.CommandBars("Frames").Controls.Add(1)
            Try
                btnDemote3.FaceId = 7992
            Catch ex As Exception
                If Val(PPApp.Version) > 9 Then
                    btnDemote3.FaceId = 4356
                Else
                    btnDemote3.FaceId = 184
                End If
            End Try
            btnDemote3.Caption = DISPLAYTEXT("TBar-Demote")
            btnDemote3.DescriptionText = "Demote Slide"
            btnDemote3.BeginGroup = True
            btnDemote3.Visible = False

            btnDemographic = PPApp.CommandBars("Shapes").Controls.Add(1)
            ' The demographic, priority-ranking and number-of-responses controls all set FaceId 0
            ' and, unlike demote, have no fallback Try around it.
            btnDemographic.FaceId = 0
            btnDemographic.Caption = DISPLAYTEXT("TBar-SetDemo")
            ' The "Shapes" copy's DescriptionText differs from the three slide-menu copies, which
            ' use "Demographic Slide"; the caption key is the same on all four.
            btnDemographic.DescriptionText = "Set Slide As Demographic"
            btnDemographic.BeginGroup = True
            btnDemographic.Visible = False

            If Val(PPApp.Version) > 9 Then
                btnDemographic1 = PPApp.CommandBars("Thumbnails").Controls.Add(1)
            Else
                btnDemographic1 = PPApp.CommandBars("Slide Miniature").Controls.Add(1)
            End If
            btnDemographic1.FaceId = 0
            btnDemographic1.Caption = DISPLAYTEXT("TBar-SetDemo")
            btnDemographic1.DescriptionText = "Demographic Slide"
            btnDemographic1.BeginGroup = True
            btnDemographic1.Visible = False

            btnDemographic2 = PPApp.CommandBars("Slide Sorter").Controls.Add(1)
            btnDemographic2.FaceId = 0
            btnDemographic2.Caption = DISPLAYTEXT("TBar-SetDemo")
            btnDemographic2.DescriptionText = "Demographic Slide"
            btnDemographic2.BeginGroup = True
            btnDemographic2.Visible = False

            btnDemographic3 = PPApp.CommandBars("Frames").Controls.Add(1)
            btnDemographic3.FaceId = 0
            btnDemographic3.Caption = DISPLAYTEXT("TBar-SetDemo")
            btnDemographic3.DescriptionText = "Demographic Slide"
            btnDemographic3.BeginGroup = True
            btnDemographic3.Visible = False

            btnPR = PPApp.CommandBars("Shapes").Controls.Add(1)
            btnPR.FaceId = 0
            btnPR.Caption = DISPLAYTEXT("TBar-SetPR")
            btnPR.DescriptionText = "Set Slide As Priority Ranking"
            ' BeginGroup is set to False explicitly, so priority ranking follows the demographic
            ' item without a requested separator.
            btnPR.BeginGroup = False
            btnPR.Visible = False

            If Val(PPApp.Version) > 9 Then
                btnPR1 = PPApp.CommandBars("Thumbnails").Controls.Add(1)
            Else
                btnPR1 = PPApp.CommandBars("Slide Miniature").Controls.Add(1)
            End If
            btnPR1.FaceId = 0
            btnPR1.Caption = DISPLAYTEXT("TBar-SetPR")
            btnPR1.DescriptionText = "Set Slide As Priority Ranking"
            btnPR1.BeginGroup = False
            btnPR1.Visible = False

            btnPR2 = PPApp.CommandBars("Slide Sorter").Controls.Add(1)
            btnPR2.FaceId = 0
            btnPR2.Caption = DISPLAYTEXT("TBar-SetPR")
            btnPR2.DescriptionText = "Set Slide As Priority Ranking"
            btnPR2.BeginGroup = False
            btnPR2.Visible = False

            btnPR3 = PPApp.CommandBars("Frames").Controls.Add(1)
            btnPR3.FaceId = 0
            btnPR3.Caption = DISPLAYTEXT("TBar-SetPR")
            btnPR3.DescriptionText = "Set Slide As Priority Ranking"
            btnPR3.BeginGroup = True
            btnPR3.Visible = False

            ' Number of responses is built the same way as priority ranking: one "Shapes" control,
            ' then one copy for each of the three slide menus.
            btnMR = PPApp.CommandBars("Shapes").Controls.Add(1)
            btnMR.FaceId = 0
            btnMR.Caption = DISPLAYTEXT("TBar-SetMR")
            btnMR.DescriptionText = "Set Number of Responses"
            btnMR.BeginGroup = False
            btnMR.Visible = False

            If Val(PPApp.Version) > 9 Then
                btnMR1 = PPApp.CommandBars("Thumbnails").Controls.Add(1)
            Else
                btnMR1 = PPApp.CommandBars("Slide Miniature").Controls.Add(1)
            End If
            btnMR1.FaceId = 0
            btnMR1.Caption = DISPLAYTEXT("TBar-SetMR")
            btnMR1.DescriptionText = "Set Number of Responses"
            btnMR1.BeginGroup = False
            btnMR1.Visible = False

            btnMR2 = PPApp.CommandBars("Slide Sorter").Controls.Add(1)
            btnMR2.FaceId = 0
            btnMR2.Caption = DISPLAYTEXT("TBar-SetMR")
            btnMR2.DescriptionText = "Set Number of Responses"
            btnMR2.BeginGroup = False
            btnMR2.Visible = False

            btnMR3 = PPApp.CommandBars("Frames").Controls.Add(1)
            btnMR3.FaceId = 0
            btnMR3.Caption = DISPLAYTEXT("TBar-SetMR")
            btnMR3.DescriptionText = "Set Number of Responses"
            btnMR3.BeginGroup = True
            btnMR3.Visible = False

            ''Speller
            ''Set the correct and incorrect
            btnSetCorrect2 = PPApp.CommandBars("Spelling").Controls.Add(1)
            ' The "Spelling" menu gets its own copy of each of the five answer-value commands,
            ' with the same caption keys and faces as the "Shapes" set except the clear-all item.
            btnSetCorrect2.FaceId = 1087
            btnSetCorrect2.Caption = DISPLAYTEXT("TBar-SetCorrect")
            btnSetCorrect2.DescriptionText = "Set as Correct"
            btnSetCorrect2.BeginGroup = True
            btnSetCorrect2.Visible = False

            btnSetIncorrect2 = PPApp.CommandBars("Spelling").Controls.Add(1)
            btnSetIncorrect2.FaceId = 1088
            btnSetIncorrect2.Caption = DISPLAYTEXT("TBar-SetIncorrect")
            btnSetIncorrect2.DescriptionText = "Set as Incorrect"
            btnSetIncorrect2.Visible = False

            btnSetPoints2 = PPApp.CommandBars("Spelling").Controls.Add(1)
            btnSetPoints2.FaceId = 1089
            btnSetPoints2.Caption = DISPLAYTEXT("TBar-SetPoint")
            btnSetPoints2.DescriptionText = "Set Point Value"
            btnSetPoints2.Visible = False

            btnSetNoValue2 = PPApp.CommandBars("Spelling").Controls.Add(1)
            btnSetNoValue2.FaceId = 358
            btnSetNoValue2.Caption = DISPLAYTEXT("TBar-ClrVals")
            btnSetNoValue2.DescriptionText = "Clear Answer Value"
            btnSetNoValue2.Visible = False

            btnResetValues2 = PPApp.CommandBars("Spelling").Controls.Add(1)
            ' The clear-all face here is 2104, while the "Shapes" clear-all item uses 1964.
            btnResetValues2.FaceId = 2104
            btnResetValues2.Caption = DISPLAYTEXT("TBar-ClrAllVals")
            btnResetValues2.DescriptionText = "Clear All Answer Values"
            btnResetValues2.BeginGroup = True
            btnResetValues2.Visible = False

            btnCountdownAddSound = PPApp.CommandBars("Shapes").Controls.Add(1)
            Try
                ' If face 6723 is rejected with an exception, the sound item falls back to face
                ' 68. This fallback does not depend on the version.
                btnCountdownAddSound.FaceId = 6723
            Catch ex As Exception
                btnCountdownAddSound.FaceId = 68
            End Try
            btnCountdownAddSound.Caption = DISPLAYTEXT("TBar-AddCDSound")
            btnCountdownAddSound.DescriptionText = "Add Countdown Sound"
            btnCountdownAddSound.BeginGroup = True
            btnCountdownAddSound.Visible = False

            btnCountdownDeleteSound = PPApp.CommandBars("Shapes").Controls.Add(1)
            ' The delete-sound item follows the add-sound item with no separator, so the two
            ' countdown-sound commands stay in one group.
            btnCountdownDeleteSound.FaceId = 4356
            btnCountdownDeleteSound.Caption = DISPLAYTEXT("TBar-DelCDSound")
            btnCountdownDeleteSound.DescriptionText = "Delete Countdown Sound"
            btnCountdownDeleteSound.Visible = False
        Catch ex As Exception
            ' The full exception text, including its stack trace, is shown in a message box with
            ' an OK button, and the method then returns normally without rethrowing.
            ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region
End Class
End Namespace
