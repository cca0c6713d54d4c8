' Sets how a Graph chart shows a changed answer, builds answer labels for Graph and Flash-based
' Fusion charts, and saves those labels back to the slide. The labels come from the bullets
' returned by m_oSlides.GetBullets and from the slide tag "AnswersAlias". Any alias that is
' missing is taken from the matching paragraph of the "TPAnswers" shape. The slide tag
' "ChartLabels" overrides the presentation's ChartLabels setting when choosing between bullets and
' aliases. PopulateFusionChartNETForm calls SetFusionChartBullets first, so the aliases it then
' reads from the tag are already filled in. The Graph routines wrap their work in SetCulture and
' RestoreCulture.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports MyToolBar = Microsoft.Office.Core.CommandBar
Imports TurningPoint.Charts
Namespace TurningPoint
Partial Public Class Charts

#Region "Graph Functions"


#Region "Color Settings"
    Public Sub SetChartColors2008(ByRef CurChart As Excel.Chart, ByVal ChartType As TPChartType, ByVal ColorIndices As String, Optional ByVal oldNumAnswers As Integer = 0)
    End Sub

    ''' <summary>
    ''' Only the first series gets per-point work. Every later series just gets its fill scheme
    ''' color reset. carray(11) is the twelfth comma-separated entry of ColorIndices, so
    ''' ColorIndices needs at least twelve entries.
    ''' </summary>
    Public Sub SetValueFormatting(ByRef CurChart As Microsoft.Office.Interop.Graph.Chart, ByVal sAnswerValues As String, ByVal ChartType As TPChartType, ByVal ColorIndices As String, ByVal iAnswerChanged As Integer)

        Dim i As Integer
        Dim ii As Integer
        Dim iiNew As Integer
        Dim carray() As String
        Dim conversion() As String
        Dim Culture As Boolean

        Culture = SetCulture()

        Dim iSerCount As Integer
        Dim iSerPtsCount As Integer
        'Get number of series
        iSerCount = CurChart.SeriesCollection.Count
        carray = Split(ColorIndices, ",")
        'Get currently saved Answer values into an array
        conversion = Split(sAnswerValues, m_oSettings.DEL1)

        'Loop thru each series...
        For i = 1 To iSerCount
            If i > 1 Then
                CurChart.SeriesCollection(i).Fill.ForeColor.schemecolor = -4105
            Else
                'Number of points
                iSerPtsCount = CurChart.SeriesCollection(i).Points.Count
                ' Pads the saved answer values so there is at least one entry per point. The
                ' Horizontal and Offset cases take their point index from this padded length. For
                ' example, 3 saved values on a 5-point series grow to 5 entries.
                If UBound(conversion) < iSerPtsCount - 1 Then
                    ReDim Preserve conversion(iSerPtsCount - 1)
                End If
                Select Case ChartType
                    Case TPChartType.Vertical
                        CurChart.SeriesCollection(iSerCount).Points(iAnswerChanged).Fill.visible = False
                        CurChart.SeriesCollection(iSerCount).Points(iAnswerChanged).Fill.ForeColor.SchemeColor = -4142
                        CurChart.SeriesCollection(i).Points(iAnswerChanged).Fill.ForeColor.SchemeColor = Val(carray(11))
                    ' Points are counted from the other end here. With 5 entries and
                    ' iAnswerChanged = 2, iiNew = 5 - 2 + 1 = 4; answer 1 maps to point 5.
                    Case TPChartType.Horizontal, TPChartType.Offset
                        ii = conversion.Length
                        iiNew = ii - iAnswerChanged + 1
                        CurChart.SeriesCollection(iSerCount).Points(iiNew).Fill.visible = False
                        CurChart.SeriesCollection(iSerCount).Points(iiNew).Fill.ForeColor.SchemeColor = -4142
                        CurChart.SeriesCollection(i).Points(iiNew).Fill.ForeColor.SchemeColor = carray(11)

                    ' The legend entry is recolored only when the chart has a legend, because
                    ' LegendEntries cannot be reached otherwise. The point's fill is then hidden.
                    Case TPChartType.Pie, TPChartType.DisPie, TPChartType.Doughnut
                        If CurChart.HasLegend Then CurChart.Legend.LegendEntries(iAnswerChanged).Font.ColorIndex = carray(11)
                        Dim oSer As Object = CurChart.SeriesCollection(i).Points(iAnswerChanged)
                        oSer.Fill.visible = False
                        oSer.Fill.ForeColor.SchemeColor = -4142
                        oSer.Fill.BackColor.SchemeColor = -4105
                        ' A detached pie has its changed slice pulled out to 25, while the other
                        ' round charts put it back to 0. The value is written only when it
                        ' differs.
                        If ChartType <> TPChartType.DisPie Then
                            If oSer.Explosion <> 0 Then oSer.Explosion = 0
                        Else
                            If oSer.Explosion <> 25 Then oSer.Explosion = 25
                        End If
                        oSer = Nothing
                End Select
            End If
        Next
        If Culture Then RestoreCulture()
    End Sub

#End Region

    ''' <summary>
    ''' Fills in missing answer aliases, writes them back to the slide, and records the bullet style
    ''' of "TPAnswers". It does not paste the bullet and value strings it builds anywhere. They only
    ''' matter through the alias rewrite at the end.
    ''' </summary>
    Public Sub SetFusionChartBullets(ByRef CurSlide As PowerPoint.Slide, ByVal iNumAnswers As Integer, Optional ByVal AddValues As Boolean = False)

        Dim sBullets As String()
        Dim i As Integer
        Dim qTextRange As PowerPoint.TextRange
        Dim sFormattedBullets As String
        Dim sFormattedValues As String
        Dim sAnswerAlias As String()
        Dim iValue As Integer
        Dim bIsImage As Boolean
        Dim bRemovePic As Boolean
        Dim bTrimBullets As Boolean

        'Set TextRange = Shape containing Answers
        qTextRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
        bIsImage = False
        sFormattedBullets = ""
        sFormattedValues = ""
        bRemovePic = False
        ' A non-empty "ChartLabels" tag takes precedence over this setting. "0" selects the alias
        ' text, and any other value selects the bullets.
        bTrimBullets = IIf(m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets, True, False)
        If CurSlide.Tags("ChartLabels") <> "" Then
            If CurSlide.Tags("ChartLabels") = "0" Then
                bTrimBullets = False
            Else
                bTrimBullets = True
            End If
        End If

        'Get bullets and answer alias
        sBullets = m_oSlides.GetBullets(True, CurSlide)
        ' A zero-based slide uses the digits 0 to 9 as bullets, which covers at most ten answers
        ' when bullets are chosen.
        If CurSlide.Tags("ZeroBased") = "True" Then sBullets = New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        sAnswerAlias = Split(CurSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
        ' Pads the aliases to iNumAnswers entries. The new entries are Nothing, so the loop below
        ' treats them as missing.
        If sAnswerAlias.Length < iNumAnswers Then
            ReDim Preserve sAnswerAlias(iNumAnswers - 1)
        End If

        For i = 1 To iNumAnswers
            ' A missing alias is read from paragraph i of the answers shape with its line break
            ' and tabs removed. Newer PowerPoint versions end paragraphs with a bare carriage
            ' return, older ones with CR LF. bRemovePic then forces the aliases to be saved back.
            If sAnswerAlias(i - 1) Is Nothing OrElse sAnswerAlias(i - 1) = "" Then
                If Val(PPApp.Version) > 11 Then
                    sAnswerAlias(i - 1) = qTextRange.Paragraphs(i, -1).Text.Replace(vbCr, "").Replace(vbTab, "")

                Else
                    sAnswerAlias(i - 1) = qTextRange.Paragraphs(i, -1).Text.Replace(vbCrLf, "").Replace(vbTab, "")

                End If
                bRemovePic = True
            End If

            ' Integer assignment rounds the share to the nearest whole number, so 3 answers give
            ' 33 and 6 answers give 17.
            iValue = 100 / iNumAnswers
            sAnswerAlias(i - 1) = sAnswerAlias(i - 1).Replace(vbTab, "")
            ' The last answer gets no trailing tab, so the strings have exactly one tab between
            ' answers.
            If i = iNumAnswers Then
                If AddValues Then
                    sFormattedValues = sFormattedValues & iValue.ToString & "%"
                End If
                If bTrimBullets Then
                    sFormattedBullets = sFormattedBullets & sBullets(i - 1)
                Else
                    sFormattedBullets = sFormattedBullets & " " & sAnswerAlias(i - 1).Replace(vbCrLf, " ")
                End If

            Else
                If AddValues Then
                    sFormattedValues = sFormattedValues & iValue.ToString & "%" & vbTab
                End If
                If bTrimBullets Then
                    sFormattedBullets = sFormattedBullets & sBullets(i - 1) & vbTab
                Else
                    sFormattedBullets = sFormattedBullets & " " & sAnswerAlias(i - 1).Replace(vbCrLf, " ") & vbTab
                End If
            End If
        Next
        ' Rejoins every alias, including any beyond iNumAnswers that came from the tag, with DEL1
        ' in front of each. It then drops the leading delimiter, so with delimiter D the aliases
        ' "Yes" and "No" are stored as "YesDNo".
        If bRemovePic Then
            sFormattedBullets = ""
            For i = 0 To UBound(sAnswerAlias)
                sFormattedBullets = sFormattedBullets & m_oSettings.DEL1 & sAnswerAlias(i).Replace(vbCrLf, " ")
            Next
            CurSlide.Tags.Add("AnswersAlias", sFormattedBullets.Substring(m_oSettings.DEL1.Length))
        End If

        ' Stores the numeric bullet style of "TPAnswers" as a shape tag. Any failure is ignored,
        ' so the tag is simply left unset.
        Try
            CurSlide.Shapes("TPAnswers").Tags.Add("AnswerBullets", CStr(Val(CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Style)))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the slide's results in the chart movie sChartPath (chart types 50-56 of frmFusionCharts):
    ''' one bar or slice per answer, labelled by bullet or alias as SetFusionChartBullets decides,
    ''' valued from the tab-separated chart string. A value format other than "0" shows the
    ''' fractions of the Per chart string as percentages.
    ''' </summary>
    Public Sub PopulateFusionChartNETForm(ByVal oFusionChart As AxShockwaveFlashObjects.AxShockwaveFlash, ByVal sChartString As String, _
                                          ByVal sValueFormat As String, ByVal lResponseCount As Long, ByVal CurSlide As PowerPoint.Slide, _
                                          ByVal sChartPath As String, ByVal bToggle As Boolean, ByVal iChartType As Integer)
        ' The number of answers is the number of tab-separated fields, so a string with no tab
        ' gives one answer.
        Dim sValues() As String = Split(sChartString, vbTab)
        Dim iNumAnswers As Integer = sValues.Length
        Dim bPercent As Boolean = (sValueFormat <> "0")
        Dim bBullets As Boolean = (m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets)
        ' This follows the same "ChartLabels" override as SetFusionChartBullets: any non-empty
        ' value other than "0" selects bullets.
        If CurSlide.Tags("ChartLabels") <> "" Then bBullets = (CurSlide.Tags("ChartLabels") <> "0")

        ' Run first so that every answer has an alias in the "AnswersAlias" tag before it is read
        ' below.
        SetFusionChartBullets(CurSlide, iNumAnswers)
        Dim sBullets() As String = m_oSlides.GetBullets(True, CurSlide)
        If CurSlide.Tags("ZeroBased") = "True" Then sBullets = New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        Dim sAliases() As String = Split(CurSlide.Tags("AnswersAlias"), m_oSettings.DEL1)

        Dim oXml As New System.Text.StringBuilder
        ' Escape keeps quotes, ampersands and angle brackets in the response count and labels from
        ' breaking the attribute values.
        oXml.Append("<graph showNames='1' decimalPrecision='0' formatNumberScale='0' subcaption='")
        oXml.Append(System.Security.SecurityElement.Escape(lResponseCount.ToString))
        oXml.Append("'")
        ' The XML travels inside the movie's query string, where "%25" is the URL encoding of a
        ' percent sign.
        If bPercent Then oXml.Append(" numberSuffix='%25'")
        oXml.Append(">")
        For i As Integer = 0 To iNumAnswers - 1
            Dim sLabel As String = ""
            ' A bullet is used only when one exists for this index. Otherwise the alias is used,
            ' and when neither exists the label stays empty.
            If bBullets AndAlso i <= UBound(sBullets) Then
                sLabel = sBullets(i)
            ElseIf i <= UBound(sAliases) Then
                sLabel = sAliases(i)
            End If
            Dim dValue As Double = Val(sValues(i))
            ' A fraction becomes a whole percent, rounded away from zero: "0.375" gives 37.5,
            ' which gives 38. The value is written in invariant form, so the decimal mark is
            ' always a point.
            If bPercent Then dValue = Math.Round(dValue * 100, 0, MidpointRounding.AwayFromZero)
            oXml.Append("<set name='" & System.Security.SecurityElement.Escape(sLabel) & "' value='" & dValue.ToString(Globalization.CultureInfo.InvariantCulture) & "'/>")
        Next
        oXml.Append("</graph>")

        ' Stops the movie and reloads it on level 0 with the current control size and the new
        ' data, then starts it again.
        oFusionChart.Stop()
        oFusionChart.LoadMovie(0, sChartPath & "?chartWidth=" & oFusionChart.Width & "&chartHeight=" & oFusionChart.Height & "&dataXML=" & oXml.ToString)
        oFusionChart.Play()
    End Sub

    ''' <summary>
    ''' Does the same alias work as SetFusionChartBullets, and also pastes the labels, and
    ''' optionally equal-share values, into the Graph datasheet. It sets the label angle and can
    ''' close Graph afterwards. When QuitGraph is true the caller must not use oGraph after the
    ''' call.
    ''' </summary>
    Public Sub SetBullets(ByRef CurSlide As PowerPoint.Slide, ByRef oGraph As Graph.Chart, ByVal iNumAnswers As Integer, Optional ByVal AddValues As Boolean = False, Optional ByVal QuitGraph As Boolean = False)
        Dim qTextRange As PowerPoint.TextRange
        Dim DataSheet As Graph.DataSheet
        Dim sBullets As String()
        Dim i As Integer
        Dim sFormattedBullets As String
        Dim sFormattedValues As String
        Dim sAnswerAlias As String()
        Dim iValue As Integer
        Dim bIsImage As Boolean
        Dim bRemovePic As Boolean
        Dim bTrimBullets As Boolean
        Dim EqnNumberFormat As String
        Dim tempFormat As String
        Dim EqnCount As Integer
        Dim Culture As Boolean
        Dim bPasted As Boolean

        'Set TextRange = Shape containing Answers
        qTextRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
        ' The culture is changed before any datasheet work and is restored only at the very end.
        Culture = SetCulture()
        DataSheet = oGraph.Application.DataSheet
        bIsImage = False
        sFormattedBullets = ""
        sFormattedValues = ""
        bRemovePic = False
        bTrimBullets = IIf(m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets, True, False)
        If CurSlide.Tags("ChartLabels") <> "" Then
            If CurSlide.Tags("ChartLabels") = "0" Then
                bTrimBullets = False
            Else
                bTrimBullets = True
            End If
        End If

        'Get bullets and answer alias
        sBullets = m_oSlides.GetBullets(True, CurSlide)
        ' The same ten digit bullets as in SetFusionChartBullets, so bullet labels cover at most
        ' ten answers.
        If CurSlide.Tags("ZeroBased") = "True" Then sBullets = New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        sAnswerAlias = Split(CurSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
        If sAnswerAlias.Length < iNumAnswers Then
            ReDim Preserve sAnswerAlias(iNumAnswers - 1)
        End If

        For i = 1 To iNumAnswers
            If sAnswerAlias(i - 1) Is Nothing OrElse sAnswerAlias(i - 1) = "" Then
                If Val(PPApp.Version) > 11 Then
                    sAnswerAlias(i - 1) = qTextRange.Paragraphs(i, -1).Text.Replace(vbCr, "").Replace(vbTab, "")

                Else
                    sAnswerAlias(i - 1) = qTextRange.Paragraphs(i, -1).Text.Replace(vbCrLf, "").Replace(vbTab, "")

                End If
                bRemovePic = True
            End If

            ' Each answer gets an equal whole-number share of 100, and that share is written only
            ' when AddValues is set. With 4 answers, row 1 receives 25% in each of four columns.
            iValue = 100 / iNumAnswers
            sAnswerAlias(i - 1) = sAnswerAlias(i - 1).Replace(vbTab, "")
            If i = iNumAnswers Then
                If AddValues Then
                    sFormattedValues = sFormattedValues & iValue.ToString & "%"
                End If
                If bTrimBullets Then
                    sFormattedBullets = sFormattedBullets & sBullets(i - 1)
                Else
                    sFormattedBullets = sFormattedBullets & " " & sAnswerAlias(i - 1).Replace(vbCrLf, " ")
                End If

            Else
                If AddValues Then
                    sFormattedValues = sFormattedValues & iValue.ToString & "%" & vbTab
                End If
                If bTrimBullets Then
                    sFormattedBullets = sFormattedBullets & sBullets(i - 1) & vbTab
                Else
                    sFormattedBullets = sFormattedBullets & " " & sAnswerAlias(i - 1).Replace(vbCrLf, " ") & vbTab
                End If
            End If
        Next


        ' The tab-separated labels go through the clipboard into row 0 starting at column A, so
        ' each answer lands in its own column.
        Try
            bIsImage = sFormattedBullets.Contains("$")
            System.Windows.Forms.Clipboard.SetDataObject(sFormattedBullets)
            DataSheet.Range("A0", "A0").Paste()

            'Set NumberFormat if contains math objects
            For i = 1 To iNumAnswers
                Dim DblVar As Double
                Dim str As String = sAnswerAlias(i - 1).Replace(vbCrLf, " ")
                ' Header cells whose alias is a non-zero number get a format that keeps its
                ' digits. For example, "2.75" has length 4 and its point at index 1, so four extra
                ' "#" are added, giving "##.#####".
                If Double.TryParse(str, DblVar) Then
                    If Double.Parse(sAnswerAlias(i - 1).Replace(vbCrLf, " ")) <> 0 Then
                        EqnNumberFormat = "##"
                        If sAnswerAlias(i - 1).Replace(vbCrLf, " ").Contains(".") Then
                            EqnNumberFormat = EqnNumberFormat & ".#"
                            For EqnCount = 0 To sAnswerAlias(i - 1).Replace(vbCrLf, " ").Length - sAnswerAlias(i - 1).Replace(vbCrLf, " ").IndexOf(".")
                                EqnNumberFormat = EqnNumberFormat & "#"
                            Next
                        End If
                        ' The column letter comes from the answer number: answer 1 gives "A0" and
                        ' answer 3 gives "C0". This yields letters only up to 26 answers.
                        tempFormat = Chr(64 + i) & "0"
                        DataSheet.Range(tempFormat, tempFormat).NumberFormat = EqnNumberFormat
                    End If
                End If
            Next

            If AddValues Then
                System.Windows.Forms.Clipboard.SetDataObject(sFormattedValues)
                DataSheet.Range("A1", "A1").Paste()
            End If
            bPasted = True

            ' Labels containing "$" are drawn flat and all other labels at 45 degrees. Short
            ' bullet labels are always flat.
            If bIsImage Then
                oGraph.Axes(1).TickLabels.Orientation = 0
            ElseIf Not bIsImage Then
                oGraph.Axes(1).TickLabels.Orientation = 45
            End If
            If bTrimBullets Then
                oGraph.Axes(1).TickLabels.Orientation = 0
            End If
        Catch ex As Exception
            ' A failed paste is reported; a chart without axes (pie, doughnut) fails on the
            ' orientation, which is left as it is.
            If Not bPasted Then TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try

        ' Saves the aliases back to the tag, joined the same way as in SetFusionChartBullets,
        ' whenever any alias was taken from the answer text.
        If bRemovePic Then
            sFormattedBullets = ""
            For i = 0 To UBound(sAnswerAlias)
                sFormattedBullets = sFormattedBullets & m_oSettings.DEL1 & sAnswerAlias(i).Replace(vbCrLf, " ")
            Next
            CurSlide.Tags.Add("AnswersAlias", sFormattedBullets.Substring(m_oSettings.DEL1.Length))
        End If

        ' Pushes the datasheet changes into the chart before Graph may be closed below.
        oGraph.Application.Update()

        If QuitGraph Then
            oGraph.Application.Quit()
            ReleaseCOMObjects(oGraph)
        End If

        Try
            CurSlide.Shapes("TPAnswers").Tags.Add("AnswerBullets", CStr(Val(CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Style)))
        Catch ex As Exception

        End Try
        If Culture Then RestoreCulture()
    End Sub

#End Region

End Class
End Namespace
