' Loads a saved export scheme from the user's Export Schemes folder and pushes its settings into
' the form's export fields (m_tGroups, m_tExport, m_tScale, the participant and order arrays) and
' into the matching option buttons, check boxes and text boxes. The file is first parsed as XML
' with an exportscheme root. Any exception raised anywhere in that pass, not only on Load, drops
' control into the Catch block, which rereads the same file in the older pipe-delimited layout of
' one line per settings screen. Both passes record validation problems in bFailed; when it is set,
' the user is told and the current scheme becomes none. m_bInScheme is held True while settings
' are applied and cleared at the end of each path.
#Region "Imports"
Imports System.Windows.Forms
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports TTMsgBox = TurningPoint.MessageBox
Imports System.Xml
Imports System.IO
Imports TurningPoint.TPSessionManagementOther
Imports TurningPoint.ControlModule
#End Region

Namespace TurningPoint
Partial Public Class frmSessionMgmt
#Region "Export Schemes"

    ''' <summary>
    ''' SchemeName is a file name inside the Export Schemes folder. It becomes m_sCurScheme up front
    ''' and is replaced by "none" only if validation fails; m_bChanged is raised before anything is
    ''' read, so it stays set even for a rejected scheme.
    ''' </summary>
    Sub ApplyScheme(ByVal SchemeName As String)
        Dim oXD As New System.Xml.XmlDocument
        Dim bXmlFailed As Boolean = False
        Dim bFailed As Boolean = False
        Dim bShowDelBox As Boolean = False
        Dim bShowJoinOther As Boolean = False
        ' Holds the five scale strings so that one IsNumeric call over their concatenation can vet
        ' them together.
        Dim sTempScale() As String

        m_sCurScheme = SchemeName
        m_bChanged = True

        ' The wait cursor and DoEvents let the form repaint before the file is read, since the
        ' whole load runs synchronously.
        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        m_bInScheme = True

        Dim iCurScreen As Integer = 1
        ' Cleared before parsing so header rows from an earlier scheme do not stay in the grid;
        ' only the XML pass refills it.
        HeadersGrid.Rows.Clear()

        ' Anything thrown inside this Try lands in the Catch block, which treats the file as the
        ' legacy text format instead. That includes a failed XML Load, a missing node used through
        ' a Nothing reference, or CBool on text it cannot convert.
        Try

            'Open the existing scheme file.
            'If something isn't numeric or is out of a correct value, reject the whole file,
            'Alert the user, set the current scheme to none, etc.

            'Try XML first
            oXD.Load(m_sMyDocs & "\Export Schemes\" & SchemeName)
            bXmlFailed = True

            Dim iCount As Integer

            ' Clears participant flags 1 through 19 before the scheme is read; index 0 is left as
            ' it was.
            For iCount = 1 To 19
                m_bPartChecked(iCount) = False
            Next iCount

            ' If the root is not exportscheme, oX is Nothing and the first GetAttribute throws,
            ' sending control to the legacy reader. The four group flags that follow use CBool
            ' directly, so unconvertible text throws rather than setting bFailed.
            Dim oX As XmlElement = CType(oXD.SelectSingleNode("exportscheme"), XmlElement)

            'Questions
            m_tGroups.QnAInfo = CBool(oX.GetAttribute("questions"))

            'Participants
            m_tGroups.ParInfo = CBool(oX.GetAttribute("participants"))

            'Responses
            m_tGroups.ResInfo = CBool(oX.GetAttribute("responses"))

            'Scores
            m_tGroups.Scores = CBool(oX.GetAttribute("scores"))

            'isalpha
            Try
                ' isalpha is optional: a conversion error is caught locally and the flag defaults
                ' to False rather than aborting the XML pass.
                m_tExport.UseAlphaChars = CBool(oX.GetAttribute("isalpha"))
            Catch exHeader As Exception
                'not critical
                m_tExport.UseAlphaChars = False
            End Try
            optChars.Checked = m_tExport.UseAlphaChars

            'headers
            Try
                ' headers is likewise optional and defaults to False; it decides below whether the
                ' exportheaders node is read at all.
                m_tGroups.IncludeHeaders = CBool(oX.GetAttribute("headers"))
            Catch
                'not critical
                m_tGroups.IncludeHeaders = False
            End Try

            'showanswers
            Dim sTemp As String = oX.GetAttribute("showanswers")
            ' showanswers is a code, not a flag: 0 shows every answer, 1 only correct answers, 2
            ' none. The String is compared numerically with the Integer cases, so "1" matches Case
            ' 1. Any other number sets bFailed and reading continues. Case 2 leaves JustCorrect as
            ' it was.
            Select Case sTemp
                Case 0
                    m_tExport.ShowAnswers = True
                    m_tExport.JustCorrect = False
                    Me.optAnsAll.Checked = True
                Case 1
                    m_tExport.ShowAnswers = True
                    m_tExport.JustCorrect = True
                    Me.optAnsCor.Checked = True
                Case 2
                    m_tExport.ShowAnswers = False
                    Me.optAnsNone.Checked = True
                Case Else
                    bFailed = True
            End Select

            'horizontal results
            m_tExport.HorizontalResults = CBool(oX.GetAttribute("horizontal"))
            ' Exactly one of the two layout options is checked, so the radio pair matches
            ' HorizontalResults.
            If m_tExport.HorizontalResults Then
                Me.optHorizontal.Checked = True
            Else
                Me.optVertical.Checked = True
            End If

            'Calc Type and Total Points
            If IsNumeric(oX.GetAttribute("calctype") & oX.GetAttribute("totpoints")) Then
                ' calctype and totpoints are vetted together by testing their concatenation: "1"
                ' and "250" give "1250", which is numeric. calctype 1 selects optCI, 2 selects
                ' optPVALS, and any other value sets bFailed.
                Select Case Val(oX.GetAttribute("calctype"))
                    Case 1
                        optCI.Checked = True
                    Case 2
                        optPVALS.Checked = True
                    Case Else
                        bFailed = True
                End Select
                ' Stored even when the value was rejected above, because bFailed is only reported
                ' after all fields are read.
                m_tExport.CalculateType = CInt(oX.GetAttribute("calctype"))

                ' totpoints must be at least 0 and below 1000000; 0 is accepted here, whereas the
                ' legacy reader requires a value above 0.
                If Val(oX.GetAttribute("totpoints")) >= 0 AndAlso Val(oX.GetAttribute("totpoints")) < 1000000 Then
                    m_tScale.TotalPoints = CDbl(oX.GetAttribute("totpoints"))
                    ' The text box gets the raw attribute text rather than the converted Double,
                    ' so the number appears as written in the file.
                    txtTotpoints.Text = oX.GetAttribute("totpoints")
                Else
                    bFailed = True
                End If
            Else
                bFailed = True
            End If

            ' Starts the field list with one element. Each child's text is written at iCount and
            ' the array grows with ReDim Preserve, so n children give exactly n entries, and no
            ' children leave a single empty slot.
            ReDim m_bPartCheckedFields(0)
            iCount = 0

            ' participantinfo must exist: For Each over a Nothing element throws and falls through
            ' to the legacy reader.
            Dim oNodeHead As XmlElement = CType(oXD.DocumentElement.SelectSingleNode("participantinfo"), XmlElement)
            For Each oNode As XmlElement In oNodeHead

                Dim sinforow As String = oNode.InnerText
                ' Names found as keys in m_oHeaderDefs are replaced by the mapped value; unknown
                ' names are stored unchanged.
                If m_oHeaderDefs.Contains(sinforow) Then
                    sinforow = m_oHeaderDefs(sinforow)
                End If

                ReDim Preserve m_bPartCheckedFields(iCount)
                m_bPartCheckedFields(iCount) = sinforow
                iCount = iCount + 1
            Next oNode


            'Export order nodes.
            ReDim m_sItemOrder(0)
            ' The order list is rebuilt from scratch. m_bUseOrder becomes True only once at least
            ' one exportorder child is read, so an empty node leaves the order unused.
            iCount = 0
            m_bUseOrder = False

            Dim oExpNode As XmlElement = CType(oXD.DocumentElement.SelectSingleNode("exportorder"), XmlElement)
            For Each oNode As XmlElement In oExpNode
                Dim sExporder As String = oNode.InnerText

                ReDim Preserve m_sItemOrder(iCount)
                m_sItemOrder(iCount).Name = sExporder
                ' Index comes from the node's index attribute, not its position, so the file
                ' decides each item's slot; CInt throws on a non-numeric index.
                m_sItemOrder(iCount).Index = CInt(oNode.GetAttribute("index"))
                iCount = iCount + 1
                m_bUseOrder = True
            Next oNode

            'Exportheaders
            If m_tGroups.IncludeHeaders Then
                ' exportheaders is read only when headers was True; each child's text becomes a
                ' new row in the grid that was cleared at the start.
                Dim oExpHeadNode As XmlElement = CType(oXD.DocumentElement.SelectSingleNode("exportheaders"), XmlElement)
                For Each oNode As XmlElement In oExpHeadNode
                    Dim sExporder As String = oNode.InnerText
                    With HeadersGrid.Rows
                        .Add(oNode.InnerText)
                    End With
                Next oNode
            End If


            'Qualifier
            Dim oqualNode As XmlElement = CType(oXD.DocumentElement.SelectSingleNode("qualifier"), XmlElement)
            ' The qualifier text is stored as is and picks the option: a double quote selects
            ' optText0, a single quote optText1, and any other text optText2.
            m_tExport.Qualifier = oqualNode.InnerText
            Select Case m_tExport.Qualifier
                Case """"
                    Me.optText0.Checked = True
                Case "'"
                    Me.optText1.Checked = True
                Case Else
                    Me.optText2.Checked = True
            End Select

            'Delimiter
            Dim oDelNode1 As XmlElement = CType(oXD.DocumentElement.SelectSingleNode("delimiter-fixed"), XmlElement)
            ' delimiterformat True means delimited output (optDelFor) and False means fixed width
            ' (optFixWid). The same choice code is then applied to whichever option group matches.
            m_tExport.DelimiterFormat = CBool(oDelNode1.GetAttribute("delimiterformat"))

            If m_tExport.DelimiterFormat Then
                Me.optDelFor.Checked = True
            Else
                Me.optFixWid.Checked = True
            End If

            Dim sDelimiters As String = oDelNode1.InnerText

            ' Choice 4 is the free-form option, and only then is the delimiter attribute copied
            ' into a text box below.
            If sDelimiters = "4" Then
                bShowDelBox = True
            End If

            If m_tExport.DelimiterFormat Then
                ' Codes 0 to 4 select the matching button in the active group; other codes select
                ' nothing and do not set bFailed.
                Select Case sDelimiters
                    Case "0"
                        optDelimiter0.Checked = True
                    Case "1"
                        optDelimiter1.Checked = True
                    Case "2"
                        optDelimiter2.Checked = True
                    Case "3"
                        optDelimiter3.Checked = True
                    Case "4"
                        optDelimiter4.Checked = True
                End Select
            Else
                Select Case sDelimiters
                    Case "0"
                        optFixed0.Checked = True
                    Case "1"
                        optFixed1.Checked = True
                    Case "2"
                        optFixed2.Checked = True
                    Case "3"
                        optFixed3.Checked = True
                    Case "4"
                        optFixed4.Checked = True
                End Select
            End If

            ' The delimiter attribute is stored in every case. In fixed-width mode the box shows
            ' its length, so a delimiter of five spaces gives "5".
            sDelimiters = oDelNode1.GetAttribute("delimiter")
            m_tExport.Delimiter = sDelimiters
            If bShowDelBox Then
                If m_tExport.DelimiterFormat Then
                    txtDelimiter.Text = m_tExport.Delimiter
                Else
                    txtFixed.Text = CStr(Len(m_tExport.Delimiter))
                End If
            End If

            'Join option and box.
            Dim oJoinNode As XmlElement = CType(oXD.DocumentElement.SelectSingleNode("join"), XmlElement)
            ' Join settings follow the delimiter pattern: inner text 0 to 4 picks optJoin0 to
            ' optJoin4. Code 4 is the custom option, and its joindelimiter attribute is shown in
            ' txtJoin.
            Dim sJoinBy As String = oJoinNode.InnerText

            If sJoinBy = "4" Then
                bShowJoinOther = True
            End If
            Select Case sJoinBy
                Case "0"
                    optJoin0.Checked = True
                Case "1"
                    optJoin1.Checked = True
                Case "2"
                    optJoin2.Checked = True
                Case "3"
                    optJoin3.Checked = True
                Case "4"
                    optJoin4.Checked = True
            End Select
            sJoinBy = oJoinNode.GetAttribute("joindelimiter")
            m_tExport.JoinDelimiter = sJoinBy
            If bShowJoinOther Then
                txtJoin.Text = m_tExport.JoinDelimiter
            End If

            'score format
            Dim oScoreFormatNode As XmlElement = CType(oXD.DocumentElement.SelectSingleNode("scoreformat"), XmlElement)
            Dim sScoreformat As String = oScoreFormatNode.InnerText

            ' All three boxes are cleared first so a combination from an earlier scheme cannot
            ' survive.
            chkScoreFormat0.Checked = False
            chkScoreFormat1.Checked = False
            chkScoreFormat2.Checked = False


            ' Codes 1 to 7 are combinations, not bits. Codes 1, 2 and 3 check one box each (0, 1,
            ' 2); 4 checks all three; 5 checks 0 and 1; 6 checks 1 and 2; 7 checks 0 and 2. For
            ' example, "6" leaves chkScoreFormat0 clear. Val turns non-numeric text into 0, which
            ' sets bFailed like any code outside 1 to 7.
            Select Case Val(sScoreformat)
                Case 1
                    chkScoreFormat0.Checked = True
                Case 2
                    chkScoreFormat1.Checked = True
                Case 3
                    chkScoreFormat2.Checked = True
                Case 4
                    chkScoreFormat0.Checked = True
                    chkScoreFormat1.Checked = True
                    chkScoreFormat2.Checked = True
                Case 5
                    chkScoreFormat0.Checked = True
                    chkScoreFormat1.Checked = True
                Case 6
                    chkScoreFormat1.Checked = True
                    chkScoreFormat2.Checked = True
                Case 7
                    chkScoreFormat0.Checked = True
                    chkScoreFormat2.Checked = True
                Case Else
                    bFailed = True
            End Select
            ' Stored even when bFailed was just set.
            m_tExport.ScoreFormat = CInt(Val(sScoreformat))

            ' Collecting the five bounds lets one IsNumeric on their concatenation vet them all;
            ' 90, 80, 70, 60 and 100 join into "90807060100".
            ReDim sTempScale(4)

            sTempScale(0) = oScoreFormatNode.GetAttribute("alow")
            sTempScale(1) = oScoreFormatNode.GetAttribute("blow")
            sTempScale(2) = oScoreFormatNode.GetAttribute("clow")
            sTempScale(3) = oScoreFormatNode.GetAttribute("dlow")
            sTempScale(4) = oScoreFormatNode.GetAttribute("max")
            If IsNumeric(String.Concat(sTempScale)) Then
                ' Bounds map to the text boxes in reverse order, ALow to txtScale4 down to DLow to
                ' txtScale1, with Max in txtScale5.
                m_tScale.ALow = CInt(oScoreFormatNode.GetAttribute("alow"))
                Me.txtScale4.Text = oScoreFormatNode.GetAttribute("alow")
                m_tScale.BLow = CInt(oScoreFormatNode.GetAttribute("blow"))
                Me.txtScale3.Text = oScoreFormatNode.GetAttribute("blow")
                m_tScale.CLow = CInt(oScoreFormatNode.GetAttribute("clow"))
                Me.txtScale2.Text = oScoreFormatNode.GetAttribute("clow")
                m_tScale.DLow = CInt(oScoreFormatNode.GetAttribute("dlow"))
                Me.txtScale1.Text = oScoreFormatNode.GetAttribute("dlow")
                m_tScale.Max = CInt(oScoreFormatNode.GetAttribute("max"))
                Me.txtScale5.Text = oScoreFormatNode.GetAttribute("max")
            Else
                bFailed = True
            End If

            ' Lets the form repaint the many control changes before any message box appears.
            Application.DoEvents()

            ' Fields and controls set above keep the values already applied; only the scheme name
            ' and its labels are reset. Exit Try skips the participant list update.
            If bFailed Then

                TPMessageBox(DISPLAYTEXT("ApSchemesInval"), _
                DISPLAYTEXT("TP-Reps"), _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Information, _
                MessageBoxDefaultButton.Button1)

                m_sCurScheme = "none"
                Me.lblCurScheme.Text = DISPLAYTEXT("ApSchemesNone")
                Me.lblCurScheme2.Text = DISPLAYTEXT("ApSchemesNone")

                Exit Try
            End If

            ' Each Partview item carries an index into m_bPartChecked in its Tag, and its check
            ' mark is set from that flag. Only the XML pass updates Partview.
            If m_tExport.Participants Then
                For i As Integer = 0 To (Partview.Items.Count - 1)
                    If m_bPartChecked(Partview.Items(i).Tag) Then
                        Partview.Items(i).Checked = True
                    Else
                        Partview.Items(i).Checked = False
                    End If
                Next i
            End If

        Catch ex As Exception

            ' Legacy format: the same file is reread as text, one pipe-separated line per settings
            ' screen, with iCurScreen counting lines from 1.
            Dim oRead As IO.StreamReader = File.OpenText(m_sMyDocs & "\Export Schemes\" & SchemeName)
            Dim oLine As String
            Dim sSplit() As String
            ' Marks the scheme as coming from the older text layout.
            m_ExportVersion = "2003"
            Dim iCount As Integer

            ' Flags are cleared so that screen 2 sets only the ones it lists.
            For iCount = 1 To 19
                m_bPartChecked(iCount) = False
            Next iCount

            Do
                oLine = oRead.ReadLine
                ' Reaching end of file leaves the loop here, and the code after the loop closes
                ' the file.
                If oLine Is Nothing Then
                    Cursor = Cursors.Default
                    Exit Do
                End If
                ' Every line is split on "|". Screens 5 and 6 use the whole line instead, so their
                ' values may contain the pipe character.
                sSplit = Split(oLine, "|")
                Application.DoEvents()

                ' Lines after the ninth match no case and are ignored. Any Exit Do stops reading
                ' at once, leaving later screens unapplied.
                Select Case iCurScreen
                    Case 1
                        ' Screen 1 needs exactly six numeric fields: the questions, participants,
                        ' responses and scores flags, the showanswers code, and the horizontal
                        ' flag, e.g. "1|0|1|1|0|1".
                        If UBound(sSplit) = 5 Then
                            If IsNumeric(sSplit(0)) And IsNumeric(sSplit(1)) And IsNumeric(sSplit(2)) And IsNumeric(sSplit(3)) And IsNumeric(sSplit(4)) And IsNumeric(sSplit(5)) Then
                                m_tGroups.QnAInfo = CBool(sSplit(0))
                                m_tGroups.ParInfo = CBool(sSplit(1))
                                m_tGroups.ResInfo = CBool(sSplit(2))
                                m_tGroups.Scores = CBool(sSplit(3))
                            Else
                                bFailed = True
                                Exit Do
                            End If
                            ' Same codes as the XML showanswers: 0 all, 1 correct only, 2 none.
                            ' Here any other value stops reading at once.
                            Select Case sSplit(4)
                                Case 0
                                    m_tExport.ShowAnswers = True
                                    m_tExport.JustCorrect = False
                                    Me.optAnsAll.Checked = True
                                Case 1
                                    m_tExport.ShowAnswers = True
                                    m_tExport.JustCorrect = True
                                    Me.optAnsCor.Checked = True
                                Case 2
                                    m_tExport.ShowAnswers = False
                                    Me.optAnsNone.Checked = True
                                Case Else
                                    bFailed = True
                                    Exit Do
                            End Select
                            m_tExport.HorizontalResults = CBool(sSplit(5))
                            If m_tExport.HorizontalResults Then
                                Me.optHorizontal.Checked = True
                            Else
                                Me.optVertical.Checked = True
                            End If
                        Else
                            bFailed = True
                            Exit Do
                        End If

                    Case 2
                        'Participants
                        For iCount = 0 To UBound(sSplit)
                            ' Screen 2 lists participant indexes to flag. Each must be numeric and
                            ' between 0 and the upper bound of m_bPartChecked, so "2|5|9" flags 2,
                            ' 5 and 9.
                            If IsNumeric(sSplit(iCount)) AndAlso Val(sSplit(iCount)) >= 0 AndAlso Val(sSplit(iCount)) <= UBound(m_bPartChecked) Then
                                m_bPartChecked(CInt(sSplit(iCount))) = True
                            Else
                                bFailed = True
                                Exit Do
                            End If
                        Next
                    Case 3
                        'Export Order
                        m_bUseOrder = False
                        ' Screen 3 replaces the order array with one slot per field, and each
                        ' Index is simply the field's position.
                        ReDim m_sItemOrder(UBound(sSplit))
                        For iCount = 0 To UBound(sSplit)
                            ' Accepted tokens are numbers or the codes Q, A, R, B, J, Sp, Sl and
                            ' Sv; anything else rejects the scheme.
                            If IsNumeric(sSplit(iCount)) Or sSplit(iCount) = "Q" Or sSplit(iCount) = "A" _
                            Or sSplit(iCount) = "R" Or sSplit(iCount) = "B" Or sSplit(iCount) = "J" _
                            Or sSplit(iCount) = "Sp" Or sSplit(iCount) = "Sl" Or sSplit(iCount) = "Sv" Then
                                m_sItemOrder(iCount).Name = sSplit(iCount)
                                m_sItemOrder(iCount).Index = iCount
                            Else
                                bFailed = True
                                Exit Do
                            End If
                        Next
                        ' Set only after every token has passed.
                        m_bUseOrder = True
                    Case 4
                        'delimiter
                        If UBound(sSplit) = 3 Then

                            If IsNumeric(sSplit(0)) Then
                                m_tExport.DelimiterFormat = CBool(sSplit(0))
                                Application.DoEvents()
                            Else
                                bFailed = True
                                Exit Do
                            End If
                            ' The qualifier is stored without checks and picks the option the same
                            ' way as the XML qualifier node.
                            m_tExport.Qualifier = sSplit(1)
                            Select Case m_tExport.Qualifier
                                Case """"
                                    Me.optText0.Checked = True
                                Case "'"
                                    Me.optText1.Checked = True
                                Case Else
                                    Me.optText2.Checked = True
                            End Select

                            If m_tExport.DelimiterFormat Then
                                Me.optDelFor.Checked = True
                            Else
                                Me.optFixWid.Checked = True
                            End If

                            Application.DoEvents()
                            If IsNumeric(sSplit(2)) Then
                                ' Code 4 is the custom delimiter, whose text arrives on screen 5.
                                If CDbl(sSplit(2)) = 4 Then bShowDelBox = True
                                If m_tExport.DelimiterFormat Then
                                    Select Case sSplit(2)
                                        Case 0
                                            Me.optDelimiter0.Checked = True
                                        Case 1
                                            Me.optDelimiter1.Checked = True
                                        Case 2
                                            Me.optDelimiter2.Checked = True
                                        Case 3
                                            Me.optDelimiter3.Checked = True
                                        Case 4
                                            Me.optDelimiter4.Checked = True
                                    End Select
                                Else
                                    Select Case sSplit(2)
                                        Case 0
                                            Me.optFixed0.Checked = True
                                        Case 1
                                            Me.optFixed1.Checked = True
                                        Case 2
                                            Me.optFixed2.Checked = True
                                        Case 3
                                            Me.optFixed3.Checked = True
                                        Case 4
                                            Me.optFixed4.Checked = True
                                    End Select
                                End If
                            Else
                                bFailed = True
                                Exit Do
                            End If

                            If IsNumeric(sSplit(3)) Then
                                ' Join code 4 is the custom join, whose text arrives on screen 6.
                                If CDbl(sSplit(3)) = 4 Then bShowJoinOther = True
                                Select Case sSplit(3)
                                    Case 0
                                        Me.optJoin0.Checked = True
                                    Case 1
                                        Me.optJoin1.Checked = True
                                    Case 2
                                        Me.optJoin2.Checked = True
                                    Case 3
                                        Me.optJoin3.Checked = True
                                    Case 4
                                        Me.optJoin4.Checked = True
                                End Select
                            Else
                                bFailed = True
                                Exit Do
                            End If
                        Else
                            bFailed = True
                            Exit Do
                        End If
                    Case 5
                        'Other delimiter box.
                        m_tExport.Delimiter = oLine
                        If bShowDelBox Then
                            If m_tExport.DelimiterFormat Then
                                txtDelimiter.Text = m_tExport.Delimiter
                            Else
                                txtFixed.Text = CStr(Len(m_tExport.Delimiter))
                            End If
                        End If
                    Case 6
                        'join other option
                        m_tExport.JoinDelimiter = oLine
                        If bShowJoinOther Then
                            txtJoin.Text = m_tExport.JoinDelimiter
                        End If
                    Case 7
                        'Score format
                        If IsNumeric(oLine) Then
                            chkScoreFormat0.Checked = False
                            chkScoreFormat1.Checked = False
                            chkScoreFormat2.Checked = False

                            Select Case Val(oLine)
                                Case 1
                                    chkScoreFormat0.Checked = True
                                Case 2
                                    chkScoreFormat1.Checked = True
                                Case 3
                                    chkScoreFormat2.Checked = True
                                Case 4
                                    chkScoreFormat0.Checked = True
                                    chkScoreFormat1.Checked = True
                                    chkScoreFormat2.Checked = True
                                Case 5
                                    chkScoreFormat0.Checked = True
                                    chkScoreFormat1.Checked = True
                                Case 6
                                    chkScoreFormat1.Checked = True
                                    chkScoreFormat2.Checked = True
                                Case 7
                                    chkScoreFormat0.Checked = True
                                    chkScoreFormat2.Checked = True
                                Case Else
                                    bFailed = True
                                    Exit Do
                            End Select

                            m_tExport.ScoreFormat = CInt(Val(oLine))
                        Else
                            bFailed = True
                            Exit Do
                        End If
                    Case 8
                        'Scale values
                        If UBound(sSplit) = 4 Then
                            ReDim sTempScale(4)
                            sTempScale(0) = sSplit(0)
                            sTempScale(1) = sSplit(1)
                            sTempScale(2) = sSplit(2)
                            sTempScale(3) = sSplit(3)
                            sTempScale(4) = sSplit(4)
                            If IsNumeric(String.Concat(sTempScale)) Then
                                m_tScale.ALow = CInt(sSplit(0))
                                Me.txtScale4.Text = sSplit(0)
                                m_tScale.BLow = CInt(sSplit(1))
                                Me.txtScale3.Text = sSplit(1)
                                m_tScale.CLow = CInt(sSplit(2))
                                Me.txtScale2.Text = sSplit(2)
                                m_tScale.DLow = CInt(sSplit(3))
                                Me.txtScale1.Text = sSplit(3)
                                m_tScale.Max = CInt(sSplit(4))
                                Me.txtScale5.Text = sSplit(4)
                            Else
                                bFailed = True
                                Exit Do
                            End If
                        Else
                            bFailed = True
                            Exit Do
                        End If
                    Case 9
                        'total points.
                        If IsNumeric(sSplit(0) & sSplit(1)) Then
                            Select Case Val(sSplit(0))
                                Case 1
                                    optCI.Checked = True
                                Case 2
                                    optPVALS.Checked = True
                                Case Else
                                    bFailed = True
                                    Exit Do
                            End Select
                            m_tExport.CalculateType = CInt(sSplit(0))
                            If Val(sSplit(1)) > 0 And Val(sSplit(1)) < 1000000 Then
                                m_tScale.TotalPoints = CDbl(sSplit(1))
                                txtTotpoints.Text = sSplit(1)
                            Else
                                bFailed = True
                                Exit Do
                            End If
                        Else
                            bFailed = True
                            Exit Do
                        End If
                End Select
                ' Advances to the next screen whether or not the current line matched a case.
                iCurScreen = iCurScreen + 1
            Loop Until oLine Is Nothing

            ' Reached both at end of file and after any Exit Do, so the reader is closed in either
            ' case.
            oRead.Close()
            oRead = Nothing

            ' Same rejection as the XML pass; settings read before the failing line stay applied.
            If bFailed Then
                TPMessageBox(DISPLAYTEXT("ApSchemesInval"), _
                DISPLAYTEXT("TP-Reps"), _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Information, _
                MessageBoxDefaultButton.Button1)

                m_sCurScheme = "none"
                Me.lblCurScheme.Text = DISPLAYTEXT("ApSchemesNone")
                Me.lblCurScheme2.Text = DISPLAYTEXT("ApSchemesNone")
            End If

            ' This path leaves through Exit Sub, so the code after End Try runs only for the XML
            ' pass.
            m_bInScheme = False
            Me.Cursor = Cursors.Default
            Application.DoEvents()

            Exit Sub

        End Try

        ' Reached after the XML pass finishes normally or leaves through Exit Try.
        m_bInScheme = False
        Cursor = Cursors.Default

    End Sub

#End Region

End Class
End Namespace
