' Imports questions from quiz packages into PowerPoint slides. ParseQP reads a .tqz file through
' QPParser, copies each question into CurSlideInfo, and calls buildSlide then ClearCurInfo for
' each one. It then passes the new slide range to m_tmrFormat and waits on m_bDone before closing
' its progress form. ParseEVQTI walks a QTI XML tree recursively, building TPSlide entries in
' oSlides through the shared iSlideCnt and inRespCond fields, so each item node must come before
' the text and response nodes beneath it. GetMasterFile picks the question file from the package
' manifest, and FindQuestionImages moves img tags out of question text into image lists.
#Region "Imports"

Imports System.Xml
Imports Microsoft.Office
Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports System.Management
#End Region

Namespace TurningPoint
Partial Public Class ZipParser

#Region "Members"

	'Import information

	'Extract Folder Path

#End Region


	''' <summary>
	''' Imports a .tqz question file. The chosen slides go to either the open presentation or a new
	''' one, and formatting is left to m_tmrFormat. Every exit passes through Finally, which waits
	''' for m_bDone, closes the progress form and closes the parser.
	''' </summary>
	Public Sub ParseQP()
		Dim oProgress As New frmProgress
		Dim ppOldView As PPT.PpViewType = PPT.PpViewType.ppViewNormal, e As QPData.QPParser.QPError
		Dim iCntr As Integer = 0, iStartIndex As Integer = 0, iAnswer As Integer
		Dim p As New QPData.QPParser, s As QPData.QPParser.TPSlide

		Try
			'Open the dialog
			p.OpenIt(DISPLAYTEXT.Item("QPList") & " (*.tqz)|*.tqz", Nothing)
			'User hit Cancel or Esc
			If p.m_ofilename = "" Then Exit Sub
			'Set this to indicate whether or not parsing has failed and formatting
			'should be suppressed in TT3Sldr
			m_bQuestionPoint = True
			'Parse it and check for errors
			e = p.ParseIt
			' Each parser error shows a message and falls through to set m_bDone True after the
			' Select. Only success returns early, leaving m_bDone False for the Finally wait.
			Select Case e
				Case QPData.QPParser.QPError.flnf
					TPMessageBox(DISPLAYTEXT.Item("FNF"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
				Case QPData.QPParser.QPError.flformat
					TPMessageBox(DISPLAYTEXT.Item("FNL"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
				Case QPData.QPParser.QPError.flcorrupt
					TPMessageBox(DISPLAYTEXT.Item("CNQ"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
				Case QPData.QPParser.QPError.Random
					'Generic Error
					TPMessageBox(DISPLAYTEXT.Item("RandomError"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
				Case QPData.QPParser.QPError.success
					'NO ERROR -- Continue Parsing

					'Create a new Pres
					If PPApp.Presentations.Count > 0 Then
						' Yes appends to the active presentation. No opens a new presentation with
						' its own window.
						Button = TPMessageBox(DISPLAYTEXT.Item("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
						If Button = DialogResult.Yes Then oPres = PPApp.ActivePresentation Else oPres = PPApp.Presentations.Add(Core.MsoTriState.msoTrue)
					Else
						oPres = PPApp.Presentations.Add(Core.MsoTriState.msoTrue)
					End If
					If PPApp.ActiveWindow.ViewType <> PPT.PpViewType.ppViewNormal Then PPApp.ActiveWindow.ViewType = PPT.PpViewType.ppViewNormal
					oPres.Tags.Add("SessionID", SessionID)

					'Get the current font
					CurFontName = oPres.SlideMaster.TextStyles(PPT.PpTextStyleType.ppDefaultStyle).Levels(1).Font.Name

					ppOldView = PPApp.ActiveWindow.ViewType
					oProgress.lblCaption.Text = DISPLAYTEXT.Item("Parser-ProgressBuild")
					oProgress.PBar.Value = 0
					oProgress.PBar.Maximum = 10
					oProgress.Show()
					Application.DoEvents()

					' Slide count before anything is added. Together with the count after the
					' loop, it brackets the slides created in this run.
					iStartIndex = PPApp.ActivePresentation.Slides.Count + 1

					For Each s In p.QuestionListSlides
						CurSlideInfo = New TPSlide
						With CurSlideInfo
							.AnsAlias = s.AnsAlias
							.AnsIDs = s.AnsIDs
							.AnsImages = s.AnsFileName
							.AnsInlineData = s.AnsInlineData
							.AnsText = s.AnsText
							.AnsValue = s.AnsValue
							.bComplexAnswers = s.bComplexAnswers
							.AnswerCount = s.AnswerCount
							.bMultiReponse = s.bMultiReponse
						End With
						' HasAnsPics becomes True if any of the first AnswerCount image entries is
						' non-empty. For example, with AnswerCount 4 and AnsImages holding "" and
						' "b.png", index 1 sets the flag and indexes 2 and 3 are skipped because
						' they lie past the list.
						If Not (CurSlideInfo.AnsImages Is Nothing) Then
							If CurSlideInfo.AnsImages.Count > 0 Then
								For iAnswer = 0 To CurSlideInfo.AnswerCount - 1
									If Not (CurSlideInfo.AnsImages Is Nothing) Then
										If iAnswer < CurSlideInfo.AnsImages.Count Then
											If CurSlideInfo.AnsImages(iAnswer) <> "" Then CurSlideInfo.HasAnsPics = True
										End If
									End If
								Next
							End If
						End If
						With CurSlideInfo
							.MultiResponse = s.MultiResponse
							.QID = s.QID
							.QuesAlias = s.QuesAlias
							.QuesFileName = s.QuesFileName
							.QuesImagePos = s.QuesImagePos
							.QuesImages = s.QuesImages
							.QuesText = s.QuesText
							.StandardsString = s.StandardsString
							.STopic = s.STopic
							.SType = s.SType
						End With
						' buildSlide uses the CurSlideInfo filled in above, and ClearCurInfo must
						' follow before the next question is copied in.
						buildSlide()
						ClearCurInfo()
						iCntr = iCntr + 1
						' The bar grows in steps of 25 so Value never reaches past Maximum. On the
						' 10th question Maximum becomes 35, and on the 35th it becomes 60.
						If iCntr = oProgress.PBar.Maximum Then
							oProgress.PBar.Maximum += 25
						End If
						oProgress.PBar.Value = iCntr
						Application.DoEvents()
					Next

					' m_iStart and m_iStop hand the new slide range to the format timer. m_bDone
					' stays False until something outside this method sets it again.
					m_iStart = iStartIndex
					m_iStop = PPApp.ActivePresentation.Slides.Count
					m_bDone = False
					m_tmrFormat.Start()

					PPApp.ActiveWindow.ViewType = ppOldView
					' Exit Sub still runs the Finally block, which is where the wait on m_bDone
					' happens.
					Exit Sub
			End Select
			m_bDone = True
		Catch ex As Exception
			m_bDone = True
			TPMessageBox(DISPLAYTEXT.Item("RandomError"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
		Finally
			' An empty file name means the dialog was cancelled, so there is no progress form to
			' finish. Only CloseIt runs.
			If p.m_ofilename <> "" Then
				'Make sure progress bar is at the end
				oProgress.PBar.Value = oProgress.PBar.Maximum
				oProgress.lblCaption.Text = DISPLAYTEXT.Item("Parser-ProgessDblChk")
				' Pumps messages until m_bDone is True. After a successful import this relies on
				' other code setting it, because the success path left it False.
				While m_bDone = False
					Application.DoEvents()
				End While

				'No Errors
				oProgress.Close()
				oProgress = Nothing

				'Reset this in case PowerPoint is closed in mid-execution
				m_bWSCExit = False
			End If

			'Close the file
			p.CloseIt()
		End Try
	End Sub

	''' <summary>
	''' Replaces each local img tag in QuesText with "[IMAGE]" and adds its src value to QuesImages.
	''' When a path is given, it is prefixed with "\" and forward slashes become backslashes. For
	''' example, src "a/b.png" with path "C:\x" gives "C:\x\a\b.png".
	''' </summary>
	Public Sub FindQuestionImages(ByRef slide As TPSlide, Optional ByVal path As String = "")
		Dim iStartPos As Integer = -1, iEndPos As Integer = -1, iNext As Integer = 0
		Dim sTemp As String = ""

		' iNext is advanced only past tags that are kept. A replaced tag disappears from the text,
		' so the next search from the same position finds the following tag.
		Do While slide.QuesText.IndexOf("<img", iNext) >= 0
			iStartPos = slide.QuesText.IndexOf("<img", iNext)
			iEndPos = slide.QuesText.IndexOf(">", iStartPos)
			sTemp = slide.QuesText.Substring(iStartPos, iEndPos - iStartPos + 1)
			' Tags whose text contains "http:" stay in the question text and add no image.
			If sTemp.Contains("http:") = False Then
				' Replace removes every identical copy of the tag at once. Duplicate tags
				' therefore give several "[IMAGE]" markers but only one list entry.
				slide.QuesText = slide.QuesText.Replace(sTemp, "[IMAGE]")
				iStartPos = sTemp.IndexOf("src")
				iEndPos = sTemp.IndexOf("""", iStartPos + 5)
				' The offset 5 skips the five characters src=" so only the quoted value remains.
				sTemp = sTemp.Substring(iStartPos + 5, iEndPos - iStartPos - 5)
				If slide.QuesImages Is Nothing Then slide.QuesImages = New ArrayList
				If path = "" Then
					slide.QuesImages.Add(sTemp)
				Else
					slide.QuesImages.Add(path & "\" & sTemp.Replace("/", "\"))
				End If
			Else
				iNext = iEndPos + 1
			End If
		Loop
		iNext = 0
		' Second pass with the same logic for upper-case tags. Mixed-case spellings such as "<Img"
		' are matched by neither pass.
		Do While slide.QuesText.IndexOf("<IMG", iNext) >= 0
			iStartPos = slide.QuesText.IndexOf("<IMG", iNext)
			iEndPos = slide.QuesText.IndexOf(">", iStartPos)
			sTemp = slide.QuesText.Substring(iStartPos, iEndPos - iStartPos + 1)
			If sTemp.Contains("http:") = False Then
				slide.QuesText = slide.QuesText.Replace(sTemp, "[IMAGE]")
				iStartPos = sTemp.IndexOf("src")
				iEndPos = sTemp.IndexOf("""", iStartPos + 5)
				sTemp = sTemp.Substring(iStartPos + 5, iEndPos - iStartPos - 5)
				If slide.QuesImages Is Nothing Then slide.QuesImages = New ArrayList
				If path = "" Then
					slide.QuesImages.Add(sTemp)
				Else
					slide.QuesImages.Add(path & "\" & sTemp.Replace("/", "\"))
				End If
			Else
				iNext = iEndPos + 1
			End If
		Loop
	End Sub

	''' <summary>
	''' Visits one node and then its children depth-first. Each recognised element updates the
	''' newest slide in oSlides, oSlides(iSlideCnt - 1). isRespLabel carries down whether an
	''' ancestor was a response_label, so text found there is read as an answer choice.
	''' </summary>
	Public Sub ParseEVQTI(ByVal node As XmlNode, Optional ByVal isRespLabel As Boolean = False)
		Dim respLbl As Boolean = False, flagOtherCond As Boolean = False
		If node.Name.ToLower = "item" Then
			'Create TP slide
			iSlideCnt += 1
			Dim sl As New TPSlide
			' Sorts the item by lower-cased title fragments padded with spaces. For example, "Q1
			' mc Colors" contains " mc " and becomes "Q", while "Q2 essay" becomes "E".
			If node.Attributes("title").Value.ToLower.Contains(" mc ") Or _
					node.Attributes("title").Value.ToLower.Contains(" tf ") Or _
					node.Attributes("title").Value.ToLower.Contains(" mtf ") Or _
					node.Attributes("title").Value.ToLower.Contains(" mr ") Or _
					node.Attributes("title").Value.ToLower.Contains(" yn ") Or _
					node.Attributes("title").Value.ToLower.Contains("multiple choice") Then
				sl.SType = "Q"
			ElseIf node.Attributes("title").Value.ToLower.Contains(" es ") Or _
					node.Attributes("title").Value.ToLower.Contains(" sa ") Or _
					node.Attributes("title").Value.ToLower.Contains(" nr ") Or _
					node.Attributes("title").Value.ToLower.Contains(" co ") Or _
					node.Attributes("title").Value.ToLower.Contains(" pr ") Or _
					node.Attributes("title").Value.ToLower.Contains(" ca ") Or _
					node.Attributes("title").Value.ToLower.Contains(" ot ") Or _
					node.Attributes("title").Value.ToLower.Contains("essay") Then
				sl.SType = "E"
			Else
				' Unrecognised items add no slide. Because flagOtherCond is checked before the
				' recursion at the end, their children are never visited.
				flagOtherCond = True
				iSlideCnt -= 1	'Only increment the counter if you're adding a slide
			End If
			If flagOtherCond = False Then
				sl.StandardsString = ""
				sl.QID = Guid.NewGuid.ToString.Replace("-", "")
				sl.MultiResponse = 1
				sl.HasAnsPics = False
				'Add to list
				oSlides.Add(sl)
			End If
		ElseIf node.Name.ToLower = "mattext" Then
			Dim a As TPSlide = oSlides(iSlideCnt - 1)	'get latest slide obj
			' The first mattext of a slide becomes its question text. Later mattext nodes count
			' only inside a response_label.
			If a.QuesText = "" Or a.QuesText Is Nothing Then
				'Get Question text
				a.QuesText = node.InnerText.Replace("<br>", "<br />")
				a.QuesAlias = node.InnerXml
				' Each img tag is removed from the text, and only the file name after the last "/"
				' is kept. That name is placed under the package's QIZ_0_M\data\images folder.
				Do While a.QuesText.Contains("<img")
					Dim sImg As String = ""

					'extract image string
					sImg = a.QuesText.Substring( _
						a.QuesText.IndexOf("<img"), _
						a.QuesText.IndexOf(">", a.QuesText.IndexOf("<img")) - a.QuesText.IndexOf("<img") + 1 _
					)

					'remove it from question text
					a.QuesText = a.QuesText.Replace(sImg, "")

					'extract image path
					sImg = sImg.Substring( _
						sImg.IndexOf("src=") + 5, _
						sImg.IndexOf(Chr(34), sImg.IndexOf("src=") + 5) - sImg.IndexOf("src=") - 5 _
					)

					'shorten it
					sImg = sImg.Substring(sImg.LastIndexOf("/") + 1)

					'add to ArrayList
					If a.QuesImages Is Nothing Then a.QuesImages = New ArrayList
					a.QuesImages.Add(ExtractPath & "\QIZ_0_M\data\images\" & sImg)
				Loop
				' A question made only of images is given a single space. The empty-text test
				' above then fails for later mattext nodes, so none of them replaces the question.
				If a.QuesText = "" Then a.QuesText = " "
			ElseIf isRespLabel = True Then
				' AnswerCount is incremented once for each answer mattext, whether that answer
				' holds text or only a picture.
				a.AnswerCount += 1
				If a.AnsText Is Nothing Then a.AnsText = New ArrayList
				Dim sAns As String = node.InnerText.Replace("<br>", " "), sImg As String, counter As Integer = 0
				Do While sAns.Contains("<img")
					'extract image string
					sImg = sAns.Substring( _
						sAns.IndexOf("<img"), _
						sAns.IndexOf(">", sAns.IndexOf("<img")) - sAns.IndexOf("<img") + 1  _
					)

					'remove it from answer choice text
					sAns = sAns.Replace(sImg, "")

					'extract image path
					sImg = sImg.Substring( _
						sImg.IndexOf("src=") + 5, _
						sImg.IndexOf(Chr(34), sImg.IndexOf("src=") + 5) - sImg.IndexOf("src=") - 5 _
					)

					'shorten it
					sImg = sImg.Substring(sImg.LastIndexOf("/") + 1)

					'add to ArrayList
					If a.AnsImages Is Nothing Then a.AnsImages = New ArrayList
					' All img tags are stripped from the answer, but the counter keeps only the
					' first image for each answer choice.
					If counter = 0 Then
						a.AnsImages.Add(ExtractPath & "\QIZ_0_M\data\images\" & sImg)
						a.HasAnsPics = True
						counter += 1
					End If
				Loop

				'Check if answer choice is empty string or if it only contains a picture
				Dim isPicChoice As Boolean = False, isHTMLEmpty As Boolean = False
				Dim oXml As XmlDocument
				' The answer is wrapped in a root element to test whether its markup holds any
				' visible text. Markup that fails to load counts as not empty.
				Try
					oXml = New XmlDocument
					oXml.LoadXml("<question>" & sAns & "</question>")

					If oXml.DocumentElement.InnerText.Replace(" ", "") = "" Then isHTMLEmpty = True
				Catch ex As Exception
					isHTMLEmpty = False
				End Try
				' Empty or image-only answers are labelled by position. For example, the third
				' answer becomes "Picture Choice 3", and the alias below gets the same number
				' because it counts after the Add.
				If sAns.Replace(" ", "") = "" Or isHTMLEmpty = True Then
					sAns = "Picture Choice " & a.AnsText.Count + 1
					isPicChoice = True
				End If
				a.AnsText.Add(sAns)

				If a.AnsAlias Is Nothing Then a.AnsAlias = New ArrayList
				If isPicChoice = False Then a.AnsAlias.Add(node.InnerXml) Else a.AnsAlias.Add("Picture Choice " & a.AnsText.Count)
			End If
			oSlides(iSlideCnt - 1) = a
		ElseIf node.Name.ToLower = "response_label" Then
			' Records the answer identifier so that later varequal values can refer to it.
			Dim a As TPSlide = oSlides(iSlideCnt - 1)   'get latest slide obj
			respLbl = True
			If a.AnsIDs Is Nothing Then a.AnsIDs = New ArrayList
			a.AnsIDs.Add(node.Attributes("ident").Value)
			'Add this to current node
			oSlides(iSlideCnt - 1) = a
		ElseIf node.Name.ToLower = "respcondition" Then
			' A missing or empty condition array, or one whose first condition has no answers, is
			' reset to a single condition. Otherwise the array grows by one, so a length of 2
			' becomes 3 and the new condition is last.
			Dim a As TPSlide = oSlides(iSlideCnt - 1)   'get latest slide obj
			If Not (a.AnswerConditions Is Nothing) Then
				If a.AnswerConditions.Length = 0 Then
					GoTo NewRespCond
				ElseIf (a.AnswerConditions(0).TPAnswers Is Nothing) OrElse (a.AnswerConditions(0).TPAnswers(0) = "") Then
					GoTo NewRespCond
				Else
					GoTo RespCondExists
				End If
			End If
NewRespCond:
			ReDim a.AnswerConditions(0)
			GoTo NewRespCondFinished
RespCondExists:
			ReDim Preserve a.AnswerConditions(a.AnswerConditions.Length)
NewRespCondFinished:
			inRespCond = True
			oSlides(iSlideCnt - 1) = a
		ElseIf node.Name.ToLower = "varequal" AndAlso inRespCond = True Then
			Dim a As TPSlide = oSlides(iSlideCnt - 1)   'get latest slide obj
			' varequal values are appended to the last condition. An absent or blank first answer
			' slot is overwritten rather than appended after.
			If (a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers Is Nothing) OrElse _
					(a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(0) = "") Then
				ReDim a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(0)
				a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(0) = node.InnerText
			Else
				ReDim Preserve a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers.Length)
				a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers.Length - 1) = node.InnerText
			End If
			'Add this to current node
			oSlides(iSlideCnt - 1) = a
		ElseIf node.Name.ToLower = "other" AndAlso inRespCond = True Then
			'Workaround: some locked EVQTI files are missing "other" condition responses
			Dim a As TPSlide = oSlides(iSlideCnt - 1)   'get latest slide obj
			' Adds the literal "other" as an answer for the last condition, using the same append
			' rule as varequal.
			If (a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers Is Nothing) OrElse _
					(a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(0) = "") Then
				ReDim a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(0)
				a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(0) = "other"
			Else
				ReDim Preserve a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers.Length)
				a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers(a.AnswerConditions(a.AnswerConditions.Length - 1).TPAnswers.Length - 1) = "other"
			End If
			'Add this to current node
			oSlides(iSlideCnt - 1) = a
		ElseIf node.Name.ToLower = "setvar" AndAlso inRespCond = True Then
			Dim a As TPSlide = oSlides(iSlideCnt - 1)	'get latest slide obj
			'Get point value
			If Double.TryParse(node.InnerText, Nothing) Then
				a.AnswerConditions(a.AnswerConditions.Length - 1).TPPoints = Double.Parse(node.InnerText)
			Else
				a.AnswerConditions(a.AnswerConditions.Length - 1).TPPoints = 0
			End If

			'Add this to current node
			oSlides(iSlideCnt - 1) = a
		End If

		'Check for child nodes
		If flagOtherCond = False Then
			' respLbl or the inherited flag is passed to the children. This marks every mattext
			' below a response_label as an answer.
			If node.HasChildNodes Then
				For Each sNode As XmlNode In node.ChildNodes
					ParseEVQTI(sNode, respLbl Or isRespLabel)
				Next sNode
			End If

			' inRespCond is cleared only after the condition's children are done, so varequal,
			' other and setvar nodes are recorded only inside a respcondition.
			If node.Name.ToLower = "respcondition" Then inRespCond = False
		End If
	End Sub

	''' <summary>
	''' Reads imsmanifest.xml and stores the href of the question resource in m_sFilename. An
	''' identifier of RESOURCE1 means a Respondus package, and res_question_library means a D2L
	''' package. If neither file is found, the function returns the enum's default value.
	''' </summary>
	Private Function GetMasterFile() As ParserFileType
		If IO.Directory.Exists(ExtractPath) AndAlso IO.File.Exists(ExtractPath & "\imsmanifest.xml") Then
			Dim oXml As New Xml.XmlDocument
			' With no resolver, external DTDs and entities named by the manifest are not fetched.
			oXml.XmlResolver = Nothing
			oXml.Load(ExtractPath & "\imsmanifest.xml")
			For Each oNode As XmlNode In oXml.DocumentElement
				If oNode.Name = "resources" Then
					For Each oNode2 As XmlNode In oNode.ChildNodes
						If oNode2.Name = "resource" Then
							If oNode2.Attributes("identifier").Value.ToUpper = "RESOURCE1" Then
								m_sFilename = oNode2.Attributes("href").Value.ToString
								GetMasterFile = ParserFileType.RespondusFile
							End If
						End If
					Next
				End If
			Next

			' The D2L identifier is searched only when no RESOURCE1 entry set a file name.
			If m_sFilename Is Nothing Then
				For Each oNode As XmlNode In oXml.DocumentElement
					If oNode.Name = "resources" Then
						For Each oNode2 As XmlNode In oNode.ChildNodes
							If oNode2.Name = "resource" Then
								If oNode2.Attributes("identifier").Value.ToLower = "res_question_library" Then
									m_sFilename = oNode2.Attributes("href").Value.ToString
									GetMasterFile = ParserFileType.D2LFile
								End If
							End If
						Next
					End If
				Next
			End If

			' Only these four percent-encodings are decoded. For example,
			' "My%20Quiz%20%281%29.xml" becomes "My Quiz (1).xml".
			If m_sFilename IsNot Nothing Then
				If m_sFilename.Contains("%20") Then m_sFilename = m_sFilename.Replace("%20", " ")
				If m_sFilename.Contains("%28") Then m_sFilename = m_sFilename.Replace("%28", "(")
				If m_sFilename.Contains("%29") Then m_sFilename = m_sFilename.Replace("%29", ")")
				If m_sFilename.Contains("%26") Then m_sFilename = m_sFilename.Replace("%26", "&")
			End If
		End If
	End Function

	''' <summary>
	''' Walks the tree depth-first and passes each item node to GetQuestionNode. It does not look
	''' inside an item for nested items.
	''' </summary>
	Private Sub ParseRecursiveQTI(ByVal oNode As XmlNode)
		For Each oNode2 As XmlNode In oNode.ChildNodes
			If oNode2.Name.ToLower = "item" Then
				GetQuestionNode(oNode2)
			Else
				If oNode2.ChildNodes.Count > 0 Then
					ParseRecursiveQTI(oNode2)
				Else
					' A childless node that is not an item is skipped, and its later siblings
					' are still visited.
					Continue For
				End If
			End If
		Next
	End Sub

End Class
End Namespace
