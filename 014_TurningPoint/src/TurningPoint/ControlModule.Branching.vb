' Decides which slide to jump to after a slide is shown, by checking the branch rules stored in
' the slide's tags against response totals, and keeps a few support routines beside it.
' CheckBranches parses the "Branches" tag into rows of conditions and tests each one through
' CalculateCondition, which compares a score, a percentage or a majority against the rule's value.
' The chosen target goes into the module field m_iBranchSlide, and 0 means no branch applies.
' AddBranchShape gives a slide an invisible click-triggered shape and records it in m_aBuilds.
' DeleteFiles empties a folder and passes over lock files of presentations that are open.
Option Strict Off
Option Explicit On

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports stdole
Imports System.Runtime.InteropServices

Namespace TurningPoint
Partial Module ControlModule

#Region "PowerPoint API Declarations"

#End Region

#Region "Branching Functions"

    ''' <summary>
    ''' Leaves its answer in m_iBranchSlide rather than returning it. A row ends the search through
    ''' Exit Sub on its first true jump, while the Branch2 fallback targets set along the way can be
    ''' overwritten by later entries and rows.
    ''' </summary>
    Public Sub CheckBranches(ByRef CurSlide As PowerPoint.Slide)

        Dim aBranches() As String
        Dim aSplitBranches() As String
        Dim oBranches As ArrayList
        Dim bStopSearchingFlag As Boolean
        Dim bAndFlag As Boolean
        Dim aItems As Boolean()
        Dim iRowCount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iAnswerCount As Integer
        Dim iTotalResponses As Integer
        Dim iSum As Integer
        Dim iFoundSlide As Integer
        Dim aBranchInfo() As BranchesInfo
        Dim aChartItems() As String

        ' Reset first so that a slide with no tag, or with no valid entries, yields 0.
        m_iBranchSlide = 0

        'read the branches of the current slide
        If Not CurSlide.Tags("Branches") = "" Then
            ' Entries are separated by ";" and the fields of one entry by ",".
            aBranches = Split(CurSlide.Tags("Branches"), ";")

            oBranches = New ArrayList

            'determine if there are any answers on the slide
            If CurSlide.Tags("SlideType") = "Q" Then
                ' The paragraph count of the TPAnswers shape is the answer count, and it is the
                ' upper bound for field 1 in the filter below.
                iAnswerCount = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs().Count
                ' Chart values are tab-separated, and a branch's 1-based Item indexes them as Item
                ' - 1.
                aChartItems = Split(CurSlide.Tags("ChartStringStd"), vbTab)

                ' aItems and aChartItems hold entries only for question slides. Elsewhere iAnswerCount is
                ' 0, so only entries whose field 1 is 0 or less are kept.
                ReDim aItems(UBound(aChartItems))
            Else
                iAnswerCount = 0
                aChartItems = New String() {}
            End If

            ' -1 means no row has been opened yet, so the first accepted entry always opens one,
            ' whatever its field 0 is.
            iRowCount = -1

            'loop through all the branches
            For i = 0 To UBound(aBranches)
                aSplitBranches = Split(aBranches(i), ",")
                ' Entries with a field count other than 6 or 8, or whose field 1 or field 5 is out
                ' of range, are dropped silently. Val turns non-numeric text into 0, so such
                ' fields pass the range checks.
                If (aSplitBranches.Length = 6 Or aSplitBranches.Length = 8) AndAlso (Val(aSplitBranches(1)) <= iAnswerCount And Val(aSplitBranches(5)) <= PPApp.ActivePresentation.Slides.Count) Then
                    ' A field 0 of "0" opens a new row, and any other value appends to the current
                    ' one. For example "0,…;1,…;0,…" gives two rows, the first holding two
                    ' entries.
                    If (aSplitBranches(0) = "0" Or iRowCount = -1) Then
                        iRowCount = iRowCount + 1
                        ReDim Preserve aBranchInfo(iRowCount)
                    End If
                    ' A 6-field entry passes 0 as the seventh argument. An 8-field entry passes
                    ' field 6, and field 7 is never read.
                    If aSplitBranches.Length = 6 Then
                        aBranchInfo(iRowCount).AddBranch(Val(aSplitBranches(0)), Val(aSplitBranches(1)), _
                            Val(aSplitBranches(2)), Val(aSplitBranches(3)), Val(aSplitBranches(4)), Val(aSplitBranches(5)), 0)
                    ElseIf aSplitBranches.Length = 8 Then
                        aBranchInfo(iRowCount).AddBranch(Val(aSplitBranches(0)), Val(aSplitBranches(1)), _
                            Val(aSplitBranches(2)), Val(aSplitBranches(3)), Val(aSplitBranches(4)), Val(aSplitBranches(5)), Val(aSplitBranches(6)))
                    End If
                End If
            Next

            ' Without this tag the total stays 0, which makes CalculateCondition skip the
            ' percentage conversion.
            If Not CurSlide.Tags("TotalResponses") = "" Then
                iTotalResponses = Val(CurSlide.Tags("TotalResponses"))
            End If

            For i = 0 To iRowCount
                bStopSearchingFlag = False
                bAndFlag = True
                oBranches.Clear()
                For j = 0 To UBound(aBranchInfo(i).Branches)
                    ' A Logical 1 entry reached after an earlier evaluation, with no stop flag
                    ' set, takes the row's last entry's Branch2 and abandons the rest of this row.
                    If aBranchInfo(i).Branches(j).Logical = 1 And bAndFlag = False And bStopSearchingFlag = False Then
                        m_iBranchSlide = aBranchInfo(i).Branches(UBound(aBranchInfo(i).Branches)).Branch2
                        Exit For
                    ElseIf aBranchInfo(i).Branches(j).Comparison = 0 And aBranchInfo(i).Branches(j).Branch = 0 Then
                        'Add the index to an arraylist which will hold the items of the same comparison
                        oBranches.Add(j)
                    ElseIf aBranchInfo(i).Branches(j).Comparison > 0 Then
                        ' An entry with Comparison > 0 closes a group of the entries collected
                        ' before it. Its own condition is the one tested, against the sum of the
                        ' whole group.
                        iSum = 0
                        'Add the index to an arraylist which will hold the items of the same comparison
                        oBranches.Add(j)
                        ' Entries before the last one are tested only when the next entry is not
                        ' Logical 1, so a chain of Logical 1 entries adds into one sum. For
                        ' example, items 1 and 2 chained with values 5 and 3 are tested once as 8.
                        For k As Integer = 0 To oBranches.Count - 1
                            'Add items to the sum for non-standard questions
                            If k < oBranches.Count - 1 Then
                                If aBranchInfo(i).Branches(oBranches(k)).Item > 0 Then
                                    ' aItems marks which answers went into the sum, so that the
                                    ' majority test in CalculateCondition compares against the
                                    ' remaining answers only.
                                    iSum += Val(aChartItems(aBranchInfo(i).Branches(oBranches(k)).Item - 1))
                                    aItems(aBranchInfo(i).Branches(oBranches(k)).Item - 1) = True
                                End If
                                If Not aBranchInfo(i).Branches(oBranches(k + 1)).Logical = 1 Then
                                    ' Once the stop flag is set, Logical 2 entries are not
                                    ' evaluated at all.
                                    If Not aBranchInfo(i).Branches(oBranches(k)).Logical = 2 Or (aBranchInfo(i).Branches(oBranches(k)).Logical = 2 And bStopSearchingFlag = False) Then
                                        If CalculateCondition(aBranchInfo(i).Branches(j), iTotalResponses, iSum, aChartItems, aItems) Then
                                            ' A Logical 1 result counts only on the row's first
                                            ' evaluation, or when a match is already recorded.
                                            If Not aBranchInfo(i).Branches(oBranches(k)).Logical = 1 Or _
                                                (aBranchInfo(i).Branches(oBranches(k)).Logical = 1 And bAndFlag = True) Or _
                                                (aBranchInfo(i).Branches(oBranches(k)).Logical = 1 And bStopSearchingFlag = True) Then
                                                ' A Branch of 0 records a match without jumping, and
                                                ' the search goes on with the stop flag set.
                                                If aBranchInfo(i).Branches(j).Branch = 0 Then
                                                    bStopSearchingFlag = True
                                                Else
                                                    m_iBranchSlide = aBranchInfo(i).Branches(j).Branch
                                                    Exit Sub
                                                End If
                                            End If
                                        Else
                                            ' A failed test stores Branch2 as the fallback target
                                            ' but keeps looping, so a later true condition can
                                            ' still replace it.
                                            m_iBranchSlide = aBranchInfo(i).Branches(j).Branch2
                                            bStopSearchingFlag = False
                                            ' Only failures before the last entry reset the
                                            ' running sum.
                                            iSum = 0
                                        End If
                                        'Reset the and flag
                                        bAndFlag = False
                                        'Re-initialise the array
                                        ReDim aItems(UBound(aChartItems))
                                    End If
                                End If
                            Else
                                ' The last entry of the group is always added to the sum, whatever
                                ' the Logical value of the entry after it.
                                If aBranchInfo(i).Branches(oBranches(k)).Item > 0 Then
                                    iSum += Val(aChartItems(aBranchInfo(i).Branches(oBranches(k)).Item - 1))
                                    aItems(aBranchInfo(i).Branches(oBranches(k)).Item - 1) = True
                                End If
                                'Check the last branch of the group
                                If Not aBranchInfo(i).Branches(oBranches(k)).Logical = 2 Or (aBranchInfo(i).Branches(oBranches(k)).Logical = 2 And bStopSearchingFlag = False) Then
                                    If CalculateCondition(aBranchInfo(i).Branches(j), iTotalResponses, iSum, aChartItems, aItems) Then
                                        If Not aBranchInfo(i).Branches(oBranches(k)).Logical = 1 Or _
                                            (aBranchInfo(i).Branches(oBranches(k)).Logical = 1 And bAndFlag = True) Or _
                                            (aBranchInfo(i).Branches(oBranches(k)).Logical = 1 And bStopSearchingFlag = True) Then
                                            If aBranchInfo(i).Branches(j).Branch = 0 Then
                                                bStopSearchingFlag = True
                                            Else
                                                m_iBranchSlide = aBranchInfo(i).Branches(j).Branch
                                                Exit Sub
                                            End If
                                        End If
                                    Else
                                        m_iBranchSlide = aBranchInfo(i).Branches(j).Branch2
                                        bStopSearchingFlag = False
                                    End If
                                    'Reset the and flag
                                    bAndFlag = False
                                    'Re-initialise the array
                                    ReDim aItems(UBound(aChartItems))
                                End If
                            End If
                        Next
                        'group processed branches
                        If aBranchInfo(i).Branches(j).Branch > 0 And bStopSearchingFlag = True Then
                            ' When the stop flag is set, for example after an earlier Branch-0
                            ' match that made this group's Logical 2 entries skip evaluation, the
                            ' group's Branch is taken directly.
                            m_iBranchSlide = aBranchInfo(i).Branches(j).Branch
                            Exit Sub
                        End If
                        ' The list is emptied so that the next group starts collecting from
                        ' scratch.
                        oBranches.Clear()
                    End If
                Next

            Next
        End If

    End Sub

    ''' <summary>
    ''' Stores the new shape in m_oCurBranchShape and registers it as a build step under the name
    ''' "TPBranchShape".
    ''' </summary>
    Private Sub AddBranchShape(ByRef CurSlide As PowerPoint.Slide)

        ' A 1×1 rectangle at the corner, fully transparent and with no outline, so nothing shows
        ' on the slide.
        m_oCurBranchShape = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 0, 0, 1, 1)
        m_oCurBranchShape.Fill.Transparency = 1
        m_oCurBranchShape.Line.Visible = MsoTriState.msoFalse
        ' When the reported version number is above 9, the effect goes through the timeline API as
        ' an on-click Appear. Otherwise it falls back to the older AnimationSettings.
        If Val(PPApp.Version) > 9 Then
            CurSlide.TimeLine.MainSequence.AddEffect(m_oCurBranchShape, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, _
                PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
        Else
            m_oCurBranchShape.AnimationSettings.Animate = MsoTriState.msoTrue
        End If
        m_aBuilds.Add("TPBranchShape")

    End Sub

    ''' <summary>
    ''' Returns False for any Condition outside 1–3, and for any Score or Percentage comparison
    ''' outside 1–6.
    ''' </summary>
    Public Function CalculateCondition(ByRef Branch As BranchInfo, ByVal Total As Integer, ByVal Sum As Integer, ByVal Resps() As String, ByVal Used() As Boolean) As Boolean
        Dim bConditionCheck As Boolean = False
        Dim iCounter As Integer
        Dim iBigAnswer As Integer


        Select Case Branch.Item
            ' With Item 0, Sum is replaced by the number of devices whose Points are above 0. Sum
            ' is ByVal, so the caller's running sum is unchanged.
            Case 0 'Counts the number of participants as opposed to the sum of their points (for true/false, etc)
                Sum = 0
                ' The loop bound comes from DeviceIDs.Count, while the values read come from
                ' DeviceInfoList.
                For iCounter = 0 To m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
                    If m_oResponseDevices.DeviceData.DeviceInfoList(iCounter).Points > 0 Then
                        Sum = Sum + 1
                    End If
                Next
        End Select

        Select Case Branch.Condition
            Case 1, 2 'Score, Percentage
                ' The percentage is rounded by CInt using banker's rounding. For example, 7 of 20
                ' gives 35, and 1 of 8 gives 12.5, which becomes 12.
                If Branch.Condition = 2 Then
                    ' A total of 0 leaves the raw sum in place, which avoids dividing by zero.
                    If Total > 0 Then
                        Sum = CInt((Sum / Total) * 100)
                    End If
                End If

                Select Case Branch.Comparison
                    Case 1 'Greater than
                        If Sum > Branch.Value Then
                            bConditionCheck = True
                        End If
                    Case 2 'Less than
                        If Sum < Branch.Value Then
                            bConditionCheck = True
                        End If
                    Case 3 'equal
                        If Sum = Branch.Value Then
                            bConditionCheck = True
                        End If
                    Case 4 'Not equal to
                        If Sum <> Branch.Value Then
                            bConditionCheck = True
                        End If
                    Case 5 'Greater than or equal to
                        If Sum >= Branch.Value Then
                            bConditionCheck = True
                        End If
                    Case 6 'Less than or equal to
                        If Sum <= Branch.Value Then
                            bConditionCheck = True
                        End If
                End Select
            Case 3 'Majority
                ' Majority starts as True, so comparisons other than 3 and 4 always pass.
                bConditionCheck = True
                If Branch.Item = 0 Then 'Default majority branching for true false or name pick questions - counts the number of participants instead of the number of points 
                    Select Case Branch.Comparison
                        Case 3
                            ' Comparison 3 needs a strict majority and comparison 4 passes
                            ' otherwise. For example, with Total 10 and Sum 6, 6 <= 4 is false, so
                            ' comparison 3 stays True and comparison 4 becomes False.
                            If Sum <= Total - Sum Then
                                bConditionCheck = False
                            End If
                        Case 4
                            If Sum > Total - Sum Then
                                bConditionCheck = False
                            End If

                    End Select
                Else 'Other questions using the numeric branching
                    iBigAnswer = 0
                    ' iBigAnswer is the largest chart value among answers not counted in the
                    ' group's sum.
                    For iCounter = 0 To UBound(Used)
                        If Used(iCounter) = False Then
                            If Val(Resps(iCounter)) > iBigAnswer Then
                                iBigAnswer = Val(Resps(iCounter))
                            End If
                        End If

                    Next

                    Select Case Branch.Comparison
                        Case 3
                            ' Ties fail comparison 3. For example, with values 5, 3 and 8 and a
                            ' group of items 1 and 2, the Sum is 8 and iBigAnswer is 8, so
                            ' comparison 3 is False and comparison 4 is True.
                            If Sum <= iBigAnswer Then
                                bConditionCheck = False
                            End If
                        Case 4
                            If Sum > iBigAnswer Then
                                bConditionCheck = False
                            End If


                    End Select

                End If

        End Select

        Return bConditionCheck

    End Function

#End Region

    ''' <summary>
    ''' Returns False when the folder can't be listed or a subfolder can't be removed. Single files
    ''' that can't be removed are skipped silently.
    ''' </summary>
    Public Function DeleteFiles(ByVal Path As String, Optional ByVal RecycleFiles As Boolean = True, Optional ByVal RemoveFolders As Boolean = False) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim sAllFiles() As String
        Dim bVisible As Boolean
        Dim sFile As String

        Try

            ' Only files directly inside Path are listed here. A missing folder throws and ends in
            ' the outer Catch.
            sAllFiles = System.IO.Directory.GetFiles(Path)

            'delete the file
            If (Val(PPApp.Version) > 11) Then

                'look through the PP hidden files to determine whether or not they are currently open
                bVisible = False
                For i = 0 To sAllFiles.Length - 1
                    'if the current file is open then do not delete it
                    Try
                        ' sFile is the file name after the last backslash.
                        sFile = sAllFiles(i).Substring(sAllFiles(i).LastIndexOf("\") + 1, sAllFiles(i).Length - sAllFiles(i).LastIndexOf("\") - 1)
                        ' A file named "~$" followed by the name of an open presentation is marked
                        ' and kept. A one-character name throws on sFile(1) and falls into the
                        ' Catch below.
                        If sFile(0) = "~" AndAlso sFile(1) = "$" Then
                            For j = 1 To PPApp.Presentations.Count
                                If sFile.Substring(2, sFile.Length - 2) = PPApp.Presentations(j).Name Then
                                    bVisible = True
                                    Exit For
                                End If
                            Next
                        End If

                        ' When recycling, a marked file is skipped and the mark is cleared for the
                        ' next file. Without recycling, every file is deleted, marked or not.
                        If RecycleFiles = True And bVisible = False Then
                            Recycle(sAllFiles(i))
                        ElseIf RecycleFiles = True And bVisible = True Then
                            bVisible = False
                        Else
                            System.IO.File.Delete(sAllFiles(i))
                        End If
                    Catch E As Exception
                        ' Any failure, in the name check or in Recycle, falls back to a direct
                        ' delete. If that fails too, the file is left and the loop continues.
                        Try
                            System.IO.File.Delete(sAllFiles(i))
                        Catch F As Exception
                        End Try
                    End Try
                Next
            Else
                ' Here there is no check for open presentations.
                For i = 0 To sAllFiles.Length - 1
                    Try
                        If RecycleFiles = True Then
                            Recycle(sAllFiles(i))
                        Else
                            System.IO.File.Delete(sAllFiles(i))
                        End If
                    Catch E As Exception
                        Try
                            System.IO.File.Delete(sAllFiles(i))
                        Catch F As Exception

                        End Try
                    End Try
                Next
            End If

            'remove the folder
            If RemoveFolders = True Then
                sAllFiles = System.IO.Directory.GetDirectories(Path)
                For i = 0 To sAllFiles.Length - 1
                    ' Each subfolder is removed recursively. A failure returns False even though
                    ' the files have already been removed.
                    System.IO.Directory.Delete(sAllFiles(i), True)
                Next
            End If

            ' True is returned even when some files could not be removed.
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

End Module


End Namespace
