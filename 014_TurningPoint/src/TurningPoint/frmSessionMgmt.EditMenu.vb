' Edit-menu handlers for the session management form that change how the answers to the selected
' question are scored, then re-score every stored response to that question. Each handler finds
' the question's XML element in TPSessionManagementOther.m_oNode, using the index of the first
' selected row in EditQuesView. It then rewrites answer or keyword value attributes for the rows
' selected in EditAnsView and rebuilds the list of answer values. Each response element then goes
' through ReCalcResponsePoints, which turns those values into points through ReturnAnswerPoints.
' Afterwards the handlers rerun EditQuesView_SelectedIndexChanged to refresh the views, and set
' m_bSessionEdited to record unsaved edits.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Office.Core
Imports stdole
Imports System.IO.Path
Imports System.Runtime.InteropServices
Imports System.Xml
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form
#Region " Variable Declaration"

#End Region

#Region " Edit Sessions Menu Items"

	''' <summary>
	''' Flips the Checked state of each selected question row on its own, so a mixed selection stays
	''' mixed instead of all rows becoming checked or all unchecked.
	''' </summary>
	Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
		'Toggles checked and unchecked values
		For i As Integer = 0 To EditQuesView.SelectedItems.Count - 1
			If EditQuesView.SelectedItems(i).Checked Then
				EditQuesView.SelectedItems(i).Checked = False
			Else
				EditQuesView.SelectedItems(i).Checked = True
			End If
		Next i
		m_bSessionEdited = True

	End Sub
	Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
		If EditQuesView.SelectedItems.Count = 0 Then Exit Sub
		' Only the first selected question is changed, and its row index is used directly as its
		' position in m_oNode.
		Dim Index As Integer = EditQuesView.SelectedItems(0).Index		'Verifies that at least one item has been selected
		TPSessionManagementOther.m_oNode(Index).SetAttribute("demo", "False")
		' Reruns the question selection handler so the views show the new demo flag.
		EditQuesView_SelectedIndexChanged(EditQuesView, e)
		m_bSessionEdited = True
	End Sub
	Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
		If EditQuesView.SelectedItems.Count = 0 Then Exit Sub
		Dim Index As Integer = EditQuesView.SelectedItems(0).Index		'Verifies that at least one item has been selected
		' Same as MenuItem1 but sets the demo flag to "True".
		TPSessionManagementOther.m_oNode(Index).SetAttribute("demo", "True")
		EditQuesView_SelectedIndexChanged(EditQuesView, e)
		m_bSessionEdited = True
	End Sub

#End Region

	'Re-calculate points for all responses of specified question (RespNode). 
	Private Sub ReCalcResponsePoints(ByRef RespNode As XmlElement, ByVal QType As String, ByVal Anonymous As Boolean, _
					ByVal ZeroBased As Boolean, ByVal KeyWords As String, ByVal KeywordValue As String, ByVal DefCor As Double, _
					ByVal DefIncor As Double, ByVal AnsVals() As String, ByVal Speed As Boolean, ByVal StartTime As Double, _
					ByVal EndTime As Double, Optional ByVal IsNumericResponse As Boolean = False)
		' Points are written to the response's points attribute only for non-anonymous questions;
		' responses to anonymous questions keep whatever points attribute they already had.
		Dim RTime As Double, [Partial] As Double, TotalPartialTime As Double
		Dim iDigit, iAnsIndex As Integer
		Dim oPts As Double = 0
		Dim Pts As Double
		Dim RText As String = RespNode.InnerText
		Dim Correct As Boolean
		Dim aKeywords() As String
		Dim ATime As Long

		If Not Anonymous Then
			If QType = "Q" Then 'if Response is a choice
				'get Response Value
				If IsNumeric(RText) Then				'If it is not numeric, then it is incorrect.  
					Correct = True							'Return = 0
					' Each character of the response is one choice digit. The points of every
					' chosen answer are summed, so a multi-digit response scores all its choices.
					For iDigit = 0 To RText.Length - 1
						' Maps each digit to a slot in AnsVals. With ZeroBased False, digit 1 maps
						' to index 0 and digit 0 maps to index 9, the tenth choice; with ZeroBased
						' True the digit is the index. Example: response "13", not zero-based,
						' scores AnsVals(0) plus AnsVals(2).
						If Not ZeroBased Then							'In this case, the first choice = 1 instead of zero, therefore this offset is corrected
							If Val(RText.Substring(iDigit, 1)) = 0 Then 'Response Value can = 0
								iAnsIndex = 9 								 'Correct ZeroBased offset.
							Else
								iAnsIndex = Val(RText.Substring(iDigit, 1)) - 1
							End If
						Else
							iAnsIndex = Val(RText.Substring(iDigit, 1))
						End If
						oPts += ReturnAnswerPoints(AnsVals(iAnsIndex), DefCor, DefIncor)
					Next iDigit
				End If
			Else 'if Response is text or numeric rather than choices.
				If IsNumericResponse Then
					'This section added for Webject - evaluates response to handle Numeric response check for
					'question pick in numeric response
					'break up the keyword string into up to three parts
					Dim KeywordPieces() As String = Split(KeyWords, ";")
					' The keyword string is split on semicolons, and the pieces are passed to
					' CheckNumericResponse in reverse order. With more than three pieces no case
					' matches, Correct stays False and the response scores 0.
					Select Case KeywordPieces.Length
						Case 1
							Correct = CheckNumericResponse(RText, "", "", KeywordPieces(0))
						Case 2
							Correct = CheckNumericResponse(RText, KeywordPieces(1), KeywordPieces(0), "")
						Case 3
							Correct = CheckNumericResponse(RText, KeywordPieces(2), KeywordPieces(1), KeywordPieces(0))
					End Select
					If Correct Then oPts = ReturnAnswerPoints(KeywordValue, DefCor, DefIncor)
				Else
					' Text responses score only when the keyword value is a positive number or
					' "Correct". A zero, negative, blank or unset value leaves 0 points, and type
					' "E" never scores on this path.
					If (IsNumeric(KeywordValue) AndAlso KeywordValue > 0) _
					 OrElse KeywordValue = "Correct" Then

						If QType <> "E" Then	'if Response is a choice
							Dim KeywordFound As Boolean = True
							' An empty keyword list counts as a match, so any response earns the
							' keyword value.
							If KeyWords <> "" Then
								aKeywords = Split(KeyWords, ";")								'Test if response matches keywords
								'look to see if any of the responses contains valid keywords, no matter which one(s) the response choose..
								'one option would be to check to see if ALL responses contain valid keywords.. but right now a keyword value is assigned to ALL keywords
								' so checking for allqh these keywords would prevent you from choose a single answer and have it be correct.
								' one solution would be to keep track of the index of the keyword list that contains that keyword.. this would allow you to identify which of the keywords was chosen.
								KeywordFound = TPSessionManagementOther.CheckKeywords(aKeywords, RText)	'if not found, don't calc points
							End If
							If KeywordFound Then oPts = ReturnAnswerPoints(KeywordValue, DefCor, DefIncor)
						End If
					End If
				End If
			End If
			' Speed scoring scales the earned points by how much of the polling window was left
			' when the response came in. Example: starttime 100, endtime 200, response time 150
			' gives RTime 50 out of 100, so 10 points become 5. A response stamped before
			' starttime keeps full points, and a window of zero length gives 0.
			If Speed Then
				ATime = Val(RespNode.GetAttribute("time"))
				Pts = oPts
				If StartTime <= ATime Then
					RTime = EndTime - ATime
					TotalPartialTime = EndTime - StartTime
					If TotalPartialTime > 0 And RTime <= TotalPartialTime Then
						[Partial] = Math.Round(RTime / TotalPartialTime * Pts, 2, MidpointRounding.AwayFromZero)
					Else
						[Partial] = 0
					End If
					oPts = [Partial]
				End If
			End If
			' The stored value is rounded to two decimals, the same rounding used for the speed
			' share.
			RespNode.SetAttribute("points", Math.Round(oPts, 2))
		End If
	End Sub
	''' <summary>
	''' Turns an answer or keyword value into points. Numeric text is its own value, and "Correct"
	''' and "Incorrect" take the question's default correct and incorrect values. Any other text,
	''' including blank or "NO VALUE", matches no case and returns 0, the default for Double.
	''' </summary>
	Public Function ReturnAnswerPoints(ByVal value As String, ByVal DefaultCVal As Double, ByVal DefaultIVal As Double) As Double
		If IsNumeric(value) Then
			Return Val(value)
		Else
			Select Case value
				Case "Correct" : Return DefaultCVal
				Case "Incorrect" : Return DefaultIVal
				Case Else
			End Select
		End If
	End Function
	''' <summary>
	''' Marks the selected answers as correct and re-scores every response to the current question.
	''' </summary>
	Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
		Dim Index, j, k As Integer
		Dim CVal, IVal As Double
		Dim AnsVals(9) As String
		Dim Changed, Anonymous, Speed, ZeroBased, Numericresponse As Boolean
		Dim RespNode, AnsNode, Node, QuesNode As XmlElement
		Dim Keywords, KeywordValue, QType As String
		Dim StartTime, EndTime As Long

		' Without a selected answer the handler only shows a notice and changes nothing.
		If EditAnsView.SelectedItems.Count = 0 Then
			TPMessageBox(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, _
							MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
			Exit Sub
		End If
		Index = EditQuesView.SelectedItems.Item(0).Index()
		QuesNode = TPSessionManagementOther.m_oNode(Index)
		CVal = Val(QuesNode.GetAttribute("cvalue"))
		IVal = Val(QuesNode.GetAttribute("ivalue"))
		QType = QuesNode.GetAttribute("type")
		' Speed and zero-based numbering are read only for choice questions ("Q"). A missing
		' attribute comes back as an empty string, which throws when converted to Boolean, so each
		' Catch treats an absent attribute as False.
		If QType = "Q" Then
			Try
				Speed = QuesNode.GetAttribute("speed")
			Catch
				Speed = False
			End Try
			Try
				ZeroBased = QuesNode.GetAttribute("zerobased")
			Catch ex As Exception
				ZeroBased = False
			End Try
		End If
		Try
			Numericresponse = QuesNode.GetAttribute("numericresponse")
		Catch ex As Exception
			Numericresponse = False
		End Try
		Try
			Anonymous = QuesNode.GetAttribute("anonymous")
		Catch ex As Exception
			Anonymous = False
		End Try

		' For type "F" the whole keyword set is marked correct. KeywordValue becomes "Correct", so
		' text responses that match the keywords earn the question's cvalue.
		If QType = "F" Then
			Node = QuesNode.SelectSingleNode("keywords")
			Node.SetAttribute("value", "Correct")
			Keywords = Node.InnerText
			KeywordValue = Node.GetAttribute("value")
		Else
			'Setting selected answers' value attribute to "Correct" and all other
			'answers to "Incorrect" if answer was incorrect (Changed=TRUE)
			'Also, creating Keywords string of answer values.
			'(This is what happens when a question is manually created in PowerPoint).
			AnsNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("answers")
			j = 0
			If Not AnsNode Is Nothing Then
				' The edited flag and Changed are set only when a selected answer was not already
				' "Correct".
				For i As Integer = 0 To EditAnsView.SelectedItems.Count - 1
					k = EditAnsView.SelectedItems.Item(i).Index
					If Not AnsNode.ChildNodes.Item(k).Attributes("value").Value = "Correct" Then
						m_bSessionEdited = True
						AnsNode.ChildNodes.Item(k).Attributes("value").Value = "Correct"
						Changed = True
					End If
				Next i
				' Once any answer has become "Correct", answers with no value are turned into
				' "Incorrect", so they score the ivalue instead of 0.
				For i As Integer = 0 To AnsNode.ChildNodes.Count - 1
					If Changed Then
						If AnsNode.ChildNodes.Item(i).Attributes("value").Value = "" OrElse AnsNode.ChildNodes.Item(i).Attributes("value").Value.ToUpper = "NO VALUE" Then
							AnsNode.ChildNodes.Item(i).Attributes("value").Value = "Incorrect"
						End If
					End If
					' AnsVals has ten slots, indexes 0 to 9, matching the ten digit choices
					' ReCalcResponsePoints can map to.
					AnsVals(i) = AnsNode.ChildNodes.Item(i).Attributes("value").Value
					Keywords = Keywords & AnsVals(i) & m_oSettings.DEL1
					j = j + 1
				Next i
				' Removes the DEL1 delimiter added after the last value.
				Keywords = Keywords.Remove(Keywords.LastIndexOf(m_oSettings.DEL1))
				' Copies the joined answer values into the keywords element's value attribute when
				' that element exists.
				If Not QuesNode.SelectSingleNode("keywords") Is Nothing Then
					QuesNode.SelectSingleNode("keywords").Attributes("value").Value = Keywords
				End If
			End If
		End If

		RespNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("responses")
		StartTime = Val(RespNode.GetAttribute("starttime"))
		EndTime = Val(RespNode.GetAttribute("endtime"))
		If Not RespNode Is Nothing Then
			' Re-scores each response with the updated values; ReCalcResponsePoints writes the
			' result straight onto the response element.
			For Each Node In RespNode.ChildNodes
				ReCalcResponsePoints(Node, QType, Anonymous, ZeroBased, Keywords, KeywordValue, CVal, IVal, AnsVals, Speed, StartTime, EndTime, Numericresponse)
			Next Node
		End If
		EditQuesView_SelectedIndexChanged(EditQuesView, e)
		AnsNode = Nothing
		Node = Nothing
	End Sub
	''' <summary>
	''' Marks the selected answers as incorrect and re-scores every response. Answers that are not
	''' selected keep their values.
	''' </summary>
	Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
		Dim Index, j, k As Integer
		Dim CVal, IVal As Double
		Dim AnsVals(9) As String
		Dim ZeroBased, Anonymous, Speed, Numericresponse As Boolean
		Dim StartTime, EndTime As Long
		Dim KeywordsNode, Node, RespNode, QuesNode, AnsNode As XmlElement
		Dim Keywords, KeywordValue, QType As String

		If EditAnsView.SelectedItems.Count = 0 Then
			TPMessageBox(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, _
						   MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
			Exit Sub
		End If
		Index = EditQuesView.SelectedItems.Item(0).Index()
		AnsNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("answers")
		QuesNode = TPSessionManagementOther.m_oNode(Index)
		CVal = Val(QuesNode.GetAttribute("cvalue"))
		IVal = Val(QuesNode.GetAttribute("ivalue"))
		QType = QuesNode.GetAttribute("type")
		If QType = "Q" Then
			Try
				Speed = QuesNode.GetAttribute("speed")
			Catch
				Speed = False
			End Try
			Try
				ZeroBased = QuesNode.GetAttribute("zerobased")
			Catch ex As Exception
				ZeroBased = False
			End Try
		End If
		Try
			Numericresponse = QuesNode.GetAttribute("numericresponse")
		Catch ex As Exception
			Numericresponse = False
		End Try
		Try
			Anonymous = QuesNode.GetAttribute("anonymous")
		Catch ex As Exception
			Anonymous = False
		End Try

		' For type "F" only the keyword value changes. Keywords and KeywordValue stay unset, so
		' non-numeric text responses re-score to 0 in ReCalcResponsePoints.
		If QuesNode.GetAttribute("type") = "F" Then
			KeywordsNode = QuesNode.SelectSingleNode("keywords")
			KeywordsNode.SetAttribute("value", "Incorrect")
		ElseIf Not AnsNode Is Nothing Then 'if Response is a choice.  Get Answer Value

			'This code sets selected answers' value attribute to "Incorrect"
			'Also, it creates Keywords string of answer values. (This is what happens
			'when a question is manually created in PowerPoint)...used for Cognotes.
			j = 0
			' Answers are matched to selections by position: j counts the answer elements and is
			' compared with each selected row's index.
			For Each Node In AnsNode.ChildNodes
				For k = 0 To EditAnsView.SelectedItems.Count - 1
					If j = EditAnsView.SelectedItems.Item(k).Index Then
						' The edited flag is set only when a value actually changes.
						If Not Node.GetAttribute("value") = "Incorrect" Then
							m_bSessionEdited = True
						End If
						Node.SetAttribute("value", "Incorrect")
						Exit For
					End If
				Next k
				AnsVals(j) = Node.GetAttribute("value")
				Keywords = Keywords & AnsVals(j) & m_oSettings.DEL1
				j = j + 1
			Next Node
			Keywords = Keywords.Remove(Keywords.LastIndexOf(m_oSettings.DEL1))
			If Not QuesNode.SelectSingleNode("keywords") Is Nothing Then
				QuesNode.SelectSingleNode("keywords").Attributes("value").Value = Keywords
			End If
		End If
		RespNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("responses")
		StartTime = Val(RespNode.GetAttribute("starttime"))
		EndTime = Val(RespNode.GetAttribute("endtime"))
		If Not RespNode Is Nothing Then
			For Each Node In RespNode.ChildNodes
				ReCalcResponsePoints(Node, QType, Anonymous, ZeroBased, Keywords, KeywordValue, CVal, IVal, AnsVals, Speed, StartTime, EndTime, Numericresponse)
			Next Node
		End If
		EditQuesView_SelectedIndexChanged(EditQuesView, e)
		RespNode = Nothing
		Node = Nothing
	End Sub
	''' <summary>
	''' Asks for a point value, assigns it to the selected answers, and re-scores every response.
	''' </summary>
	Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
		Dim Index, j, k As Integer
		Dim CVal, IVal, Val2 As Double
		Dim AnsVals(9) As String
		Dim Speed, ZeroBased, Anonymous, Numericresponse As Boolean
		Dim StartTime, EndTime As Long
		Dim AnsNode, RespNode, QuesNode, Node As XmlElement
		Dim Keywords, QType As String

		If EditAnsView.SelectedItems.Count = 0 Then
			TPMessageBox(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, _
						   MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
			Exit Sub
		End If
		Try
			' If the input dialog or the conversion fails, or VerifyPointValue rejects the text,
			' the handler ends without changes.
			Dim oText As String = TPInputBox.ShowForm(DISPLAYTEXT("TP-Reps"), DISPLAYTEXT("Tbar-EnterPointVal"), "", False)
			If VerifyPointValue(oText, False) Then
				' The entered value is rounded to two decimals before it is stored.
				Val2 = Math.Round(CDbl(oText), 2)
				m_bSessionEdited = True
			Else : Exit Sub
			End If
		Catch
			Exit Sub
		End Try
		Index = EditQuesView.SelectedItems.Item(0).Index()
		AnsNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("answers")
		QuesNode = TPSessionManagementOther.m_oNode(Index)
		CVal = Val(QuesNode.GetAttribute("cvalue"))
		IVal = Val(QuesNode.GetAttribute("ivalue"))
		QType = QuesNode.GetAttribute("type")
		If QType = "Q" Then
			Try
				Speed = QuesNode.GetAttribute("speed")
			Catch
				Speed = False
			End Try
			Try
				ZeroBased = QuesNode.GetAttribute("zerobased")
			Catch
				ZeroBased = False
			End Try
		End If
		Try
			Anonymous = QuesNode.GetAttribute("anonymous")
		Catch
			Anonymous = False
		End Try
		Try
			Numericresponse = QuesNode.GetAttribute("numericresponse")
		Catch
			Numericresponse = False
		End Try

		' For type "F" the number becomes the keyword value, and it is also passed as KeywordValue
		' below. Matching text responses then earn exactly that many points when it is positive,
		' and 0 otherwise.
		If QuesNode.GetAttribute("type") = "F" Then
			QuesNode.SelectSingleNode("keywords").Attributes("value").Value = Val2
			Keywords = QuesNode.SelectSingleNode("keywords").InnerText
		ElseIf Not AnsNode Is Nothing Then 'if Response is a choice.  Get Answer Value

			'This code sets selected answers' value attribute to the entered point value
			'(This is what happens when a question is manually created in PowerPoint)
			j = 0
			For Each Node In AnsNode.ChildNodes
				For k = 0 To EditAnsView.SelectedIndices.Count - 1
					If j = EditAnsView.SelectedItems.Item(k).Index Then
						' Selected answers take the entered number as their value, so
						' ReturnAnswerPoints scores them as that number.
						Node.SetAttribute("value", Val2)
						Exit For
					End If
				Next k
				AnsVals(j) = Node.GetAttribute("value")
				Keywords = Keywords & AnsVals(j) & m_oSettings.DEL1
				j = j + 1
			Next Node
			Keywords = Keywords.Remove(Keywords.LastIndexOf(m_oSettings.DEL1))
			If Not QuesNode.SelectSingleNode("keywords") Is Nothing Then
				QuesNode.SelectSingleNode("keywords").Attributes("value").Value = Keywords
			End If
		End If
		RespNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("responses")
		StartTime = Val(RespNode.GetAttribute("starttime"))
		EndTime = Val(RespNode.GetAttribute("endtime"))
		If Not RespNode Is Nothing Then
			For Each Node In RespNode.ChildNodes
				' Val2 goes in as KeywordValue and is converted to its string form.
				ReCalcResponsePoints(Node, QType, Anonymous, ZeroBased, Keywords, Val2, CVal, IVal, AnsVals, Speed, StartTime, EndTime, Numericresponse)
			Next Node
		End If
		EditQuesView_SelectedIndexChanged(EditQuesView, e)
		RespNode = Nothing
		Node = Nothing
	End Sub
	''' <summary>
	''' Clears the value of the selected answers, so they are worth 0 points, and re-scores every
	''' response.
	''' </summary>
	Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
		Dim Index, j, k As Integer
		Dim CVal, IVal As Double
		Dim AnsVals(9) As String
		Dim ZeroBased, Anonymous, Speed, Numericresponse As Boolean
		Dim StartTime, EndTime As Long
		Dim AnsNode, RespNode, QuesNode, Node As XmlElement
		Dim Keywords, KeywordValue As String
		Dim AllBlank As Boolean

		If EditAnsView.SelectedItems.Count = 0 Then
			TPMessageBox(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, _
						   MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
			Exit Sub
		End If
		Index = EditQuesView.SelectedItems.Item(0).Index()
		QuesNode = TPSessionManagementOther.m_oNode(Index)
		CVal = Val(QuesNode.GetAttribute("cvalue"))
		IVal = Val(QuesNode.GetAttribute("ivalue"))
		Dim QType As String = QuesNode.GetAttribute("type")
		If QType = "Q" Then
			Try
				Speed = QuesNode.GetAttribute("speed")
			Catch
				Speed = False
			End Try
			Try
				ZeroBased = QuesNode.GetAttribute("zerobased")
			Catch ex As Exception
				ZeroBased = False
			End Try
		End If
		Anonymous = False
		Try
			Anonymous = QuesNode.GetAttribute("anonymous")
		Catch ex As Exception
			Anonymous = False
		End Try
		Try
			Numericresponse = QuesNode.GetAttribute("numericresponse")
		Catch ex As Exception
			Numericresponse = False
		End Try

		If TPSessionManagementOther.m_oNode(Index).GetAttribute("type") = "F" Then
			AnsNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("keywords")
			AnsNode.SetAttribute("value", "")
		Else
			AnsNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("answers")
			If Not AnsNode Is Nothing Then
				' If every selected answer is already blank or "NO VALUE", nothing would change,
				' so the handler exits before touching any XML.
				AllBlank = True
				For i As Integer = 0 To EditAnsView.SelectedItems.Count - 1
					If Not AnsNode.ChildNodes.Item(EditAnsView.SelectedItems.Item(i).Index).Attributes("value").Value = "" _
					 AndAlso Not AnsNode.ChildNodes.Item(EditAnsView.SelectedItems.Item(i).Index).Attributes("value").Value.ToUpper = "NO VALUE" Then
						AllBlank = False : Exit For
					End If
				Next i
				If AllBlank Then Exit Sub
				' Clearing is refused, with a notice, while any unselected answer is marked
				' "Correct".
				For i As Integer = 0 To EditAnsView.Items.Count - 1
					If Not EditAnsView.Items(i).Selected Then
						If AnsNode.ChildNodes.Item(i).Attributes("value").Value = "Correct" Then
							TPMessageBox(DISPLAYTEXT("NoValueDenied"), "TurningPoint", MessageBoxButtons.OK, _
											 MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
							Exit Sub
						End If
					End If
				Next i
				j = 0
				For Each Node In AnsNode.ChildNodes
					For k = 0 To EditAnsView.SelectedIndices.Count - 1
						' Here answers are matched by the text of their "text" child against the
						' selected rows' text, not by index. Answers with the same text are
						' therefore all cleared when one of them is selected.
						If Node.SelectSingleNode("text").InnerText = EditAnsView.SelectedItems.Item(k).Text Then
							Node.SetAttribute("value", "")
							Exit For
						End If
					Next k
					AnsVals(j) = Node.GetAttribute("value")
					Keywords = Keywords & AnsVals(j) & m_oSettings.DEL1
					j = j + 1
				Next Node
				Keywords = Keywords.Remove(Keywords.LastIndexOf(m_oSettings.DEL1))
				If Not QuesNode.SelectSingleNode("keywords") Is Nothing Then
					QuesNode.SelectSingleNode("keywords").Attributes("value").Value = Keywords
				End If
			End If
		End If
		' AnsNode is reused here to hold the responses element.
		AnsNode = TPSessionManagementOther.m_oNode(Index).SelectSingleNode("responses")
		StartTime = Val(AnsNode.GetAttribute("starttime"))
		EndTime = Val(AnsNode.GetAttribute("endtime"))
		If Not AnsNode Is Nothing Then
			For Each Node In AnsNode.ChildNodes
				' KeywordValue is never assigned in this handler, so text responses re-score to 0
				' unless they are numeric responses.
				ReCalcResponsePoints(Node, QType, Anonymous, ZeroBased, Keywords, KeywordValue, CVal, IVal, AnsVals, Speed, StartTime, EndTime, Numericresponse)
			Next Node
		End If
		EditQuesView_SelectedIndexChanged(EditQuesView, e)
		AnsNode = Nothing
		Node = Nothing
		' The edited flag is set at the end for every path that reaches here, including type "F".
		m_bSessionEdited = True

	End Sub


End Class
End Namespace
