' Turns QTI question items from an extracted package into TPSlide objects added to oSlides,
' storing question text, answer choices, image paths and answer values in parallel lists.
' GetQuestionNode handles one item: it passes the presentation subtree to ParseQuestionInfo, which
' hands response_lid to ParseAnswerInfo, and passes the resprocessing subtree to
' ParseAnswerValueInfo. Items it cannot keep are tallied by kind into counters and comma-separated
' lists of question numbers. ParseQTI_11 instead walks a whole section, classifying each item by
' its title attribute and reading fixed node paths inline. Every image reference goes through
' ImagePath, and the flags bValidSlide, bMatching and bAlgorithmic are shared between
' GetQuestionNode and ParseQuestionInfo and reset for each item.
#Region " Imports "

Imports System.Drawing.Imaging
Imports System.Xml
Imports ChilkatDotNet

#End Region

Namespace TurningPoint
Partial Public Class ZipParser

    ''' <summary>
    ''' Builds one slide from an item node. The shared flags are reset first because
    ''' ParseQuestionInfo may clear bValidSlide or set bAlgorithmic while it runs. Child order
    ''' matters: ParseAnswerValueInfo reads SType and bMultiReponse, so it sees their values only
    ''' when presentation comes before resprocessing.
    ''' </summary>
    Private Sub GetQuestionNode(ByVal onode As XmlNode)
        Dim ochild As XmlNode
        Dim oSlide As New TPSlide
        bValidSlide = False
        bMatching = False
        bAlgorithmic = False
        For Each ochild In onode.ChildNodes
            If ochild.Name.ToLower = "presentation" Then
                ' A presentation child is what makes the item keepable. Counting it in
                ' iQuestionCount gives the skipped-item lists below their 1-based question
                ' numbers.
                bValidSlide = True
                oSlide.SType = "Q"
                iQuestionCount = iQuestionCount + 1
                ParseQuestionInfo(ochild, oSlide)
            ElseIf ochild.Name.ToLower = "resprocessing" Then
                ParseAnswerValueInfo(ochild, oSlide)
            ElseIf ochild.Name.ToLower = "itemmetadata" Then
                ' A matching item is recognised by the text of itemmetadata's first child, and the
                ' Count check guards against empty metadata. The loop stops at once, so nothing
                ' more of the item is parsed, but the item is still counted as a question.
                If ochild.ChildNodes.Count > 0 AndAlso ochild.ChildNodes.Item(0).InnerText = "Matching" Then
                    bValidSlide = False
                    bMatching = True
                    iQuestionCount = iQuestionCount + 1
                    Exit For
                End If
            End If
        Next

        ' Kept slides go to oSlides. Every other item falls into exactly one category below,
        ' tested in this order, and also raises iSkipped.
        If bValidSlide Then
            oSlides.Add(oSlide)
        Else
            If bMatching Then
                iMatching = iMatching + 1
                ' Each list grows by the current question number plus a separator, e.g. matching
                ' items at questions 3 and 7 give "3, 7, ".
                sMatching = sMatching & iQuestionCount & ", "
            ElseIf bAlgorithmic Then
                iAlgorithmic = iAlgorithmic + 1
                sAlgorithmic = sAlgorithmic & iQuestionCount & ", "
            ElseIf oSlide.SType = "E" Then
                iEssay = iEssay + 1
                sEssay = sEssay & iQuestionCount & ", "
            ElseIf oSlide.SType = "F" Then
                iFillInBlank = iFillInBlank + 1
                sFillInBlank = sFillInBlank & iQuestionCount & ", "
            ElseIf oSlide.MultiResponse > 1 Then
                iMultipleResponse = iMultipleResponse + 1
                sMultipleResponse = sMultipleResponse & iQuestionCount & ", "
            ElseIf oSlide.AnswerCount = 2 Then
                ' Two answers count as true/false only when the texts are exactly "True" then
                ' "False". Any other pair, including "False" first, is counted as multiple choice.
                If oSlide.AnsText(0) = "True" And oSlide.AnsText(1) = "False" Then
                    iTrueFalse = iTrueFalse + 1
                    sTrueFalse = sTrueFalse & iQuestionCount & ", "
                Else
                    iMultipleChoice = iMultipleChoice + 1
                    sMultipleChoice = sMultipleChoice & iQuestionCount & ", "
                End If
            Else
                iMultipleChoice = iMultipleChoice + 1
                sMultipleChoice = sMultipleChoice & iQuestionCount & ", "
            End If
            iSkipped = iSkipped + 1
        End If
    End Sub

    ''' <summary>
    ''' Walks the presentation subtree depth-first, recursing into material and any unrecognised
    ''' node, so question text and images are found at any depth.
    ''' </summary>
    Private Sub ParseQuestionInfo(ByVal oNode As XmlNode, ByRef oSlide As TPSlide)
        Dim q As XmlNode
        For Each q In oNode.ChildNodes
            If q.Name.ToLower = "material" Then
                ParseQuestionInfo(q, oSlide)
            ElseIf q.Name.ToLower = "mattext" Then ' this has question text or answer text
                'question/answer text
                If q.InnerText.Contains("<!--$rSp_js_alg") Then
                    ' The marker inside mattext flags an algorithmic question, so the slide is
                    ' invalidated. The remaining siblings at this level are not read, although
                    ' enclosing recursive calls carry on.
                    bValidSlide = False
                    bAlgorithmic = True
                    Exit For
                End If
                ' In VB, comparing Nothing with "" is true, so the first text piece initialises
                ' QuesText and later pieces are appended with no separator.
                If oSlide.QuesText = "" Then
                    oSlide.QuesText = q.InnerText
                Else
                    oSlide.QuesText = oSlide.QuesText + q.InnerText
                End If
            ElseIf q.Name.ToLower = "matimage" Then
                If oSlide.QuesImages Is Nothing Then oSlide.QuesImages = New ArrayList
                ' The uri attribute must exist, and ImagePath throws if it resolves outside the
                ' package folder.
                oSlide.QuesImages.Add(ImagePath(q.Attributes.ItemOf("uri").InnerText))
            ElseIf q.Name.ToLower = "response_lid" Then ' contains answer choices
                ' Cardinality decides single versus multiple response. For multiple, MultiResponse
                ' starts at 0 and ParseAnswerValueInfo raises it once per positive setvar. The
                ' attribute must be present, and any other value leaves both fields unchanged.
                If q.Attributes.ItemOf("rcardinality").Value.ToLower = "single" Then
                    oSlide.SType = "Q"
                    oSlide.MultiResponse = 1
                    oSlide.bMultiReponse = False
                ElseIf q.Attributes.ItemOf("rcardinality").Value.ToLower = "multiple" Then
                    oSlide.MultiResponse = 0
                    oSlide.bMultiReponse = True
                End If
                ParseAnswerInfo(q, oSlide)
                ' Once the answer block is parsed, the remaining siblings at this level are
                ' ignored.
                Exit Sub
            ElseIf q.Name.ToLower = "render_fib" Then
                ' this is essay, pick up the attribute rows = 5
                If q.Attributes.ItemOf("rows") IsNot Nothing Then
                    oSlide.SType = "E"
                    Exit Sub
                Else
                    oSlide.SType = "F"
                    Exit Sub
                End If
            Else
                ParseQuestionInfo(q, oSlide)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads answer choices recursively. Each response_label appends one empty entry to each of the
    ''' four parallel answer lists, and later nodes fill only the last entry, so index i in each
    ''' list normally describes the same choice.
    ''' </summary>
    Private Sub ParseAnswerInfo(ByVal oNode As XmlNode, ByRef oSlide As TPSlide)
        Dim a, n, p As XmlNode
        For Each a In oNode.ChildNodes
            If a.Name.ToLower = "render_fib" Then
                ' this is essay, pick up the attribute rows = 5
                If a.Attributes.ItemOf("rows") IsNot Nothing Then
                    oSlide.SType = "E"

                Else
                    oSlide.SType = "F"
                End If
            ElseIf a.Name.ToLower = "response_label" Then ' actually contains the actual answer 
                If (oSlide.AnsText Is Nothing) Then oSlide.AnsText = New ArrayList
                If oSlide.AnsImages Is Nothing Then oSlide.AnsImages = New ArrayList
                If oSlide.AnsAlias Is Nothing Then oSlide.AnsAlias = New ArrayList
                If oSlide.AnsIDs Is Nothing Then oSlide.AnsIDs = New ArrayList
                oSlide.AnsText.Add("")
                oSlide.AnsImages.Add("")
                oSlide.AnsAlias.Add("")
                oSlide.AnsIDs.Add("")
                oSlide.AnswerCount = oSlide.AnswerCount + 1
                ' Follows first children only until it reaches a material node. The label must
                ' have such a chain, otherwise the walk reaches Nothing and fails.
                n = a.ChildNodes.Item(0)
                While (n.Name.ToLower <> "material")
                    n = n.ChildNodes.Item(0)
                End While
                ' n should be at material node
                For Each p In n.ChildNodes
                    If p.Name.ToLower = "mattext" Then
                        If oSlide.AnsText(oSlide.AnsText.Count - 1) = "" Then
                            oSlide.AnsText(oSlide.AnsText.Count - 1) = p.InnerText
                        Else
                            ' When the entry already starts with "[IMAGE]", text arriving after
                            ' the image is dropped so that marker stays first.
                            If oSlide.AnsText.Item(oSlide.AnsText.Count - 1).ToString.StartsWith("[IMAGE]") Then
                                ' don't over write the [IMAGE indicator with text
                            Else
                                oSlide.AnsText(oSlide.AnsText.Count - 1) = oSlide.AnsText(oSlide.AnsText.Count - 1) & p.InnerText
                            End If
                        End If
                    ElseIf p.Name.ToLower = "matimage" Then
                        oSlide.HasAnsPics = True
                        ' The first image of a choice sets its path and marks the text: "[IMAGE]"
                        ' alone if there was no text, otherwise appended, e.g. "Paris" becomes
                        ' "Paris[IMAGE]".
                        If oSlide.AnsImages(oSlide.AnsImages.Count - 1) = "" Then
                            oSlide.AnsImages(oSlide.AnsImages.Count - 1) = ImagePath(p.Attributes.ItemOf("uri").Value.ToString)
                            ' if image and no text we'll need a dummy AnsText
                            If oSlide.AnsText(oSlide.AnsText.Count - 1) = "" Then
                                oSlide.AnsText(oSlide.AnsText.Count - 1) = "[IMAGE]"
                            Else
                                'if we already have text we just add [IMAGE] so we know we had an image 
                                oSlide.AnsText(oSlide.AnsText.Count - 1) = oSlide.AnsText(oSlide.AnsText.Count - 1) & "[IMAGE]"
                            End If

                        Else
                            ' this is a 2nd image but a new answer choice thus no answer text
                            oSlide.AnsImages.Add(ImagePath(p.Attributes.ItemOf("uri").Value.ToString))
                            ' A second image in the same label counts as another choice: AnsImages
                            ' gains an entry and AnswerCount rises, but AnsText, AnsAlias and
                            ' AnsIDs are not extended. The last text entry is overwritten and the
                            ' lists then differ in length.
                            oSlide.AnsText(oSlide.AnsText.Count - 1) = "[IMAGE]"
                            oSlide.AnswerCount = oSlide.AnswerCount + 1
                        End If
                    End If
                Next
            ElseIf a.Name.ToLower = "mattext" Then 'without response label
                ' mattext and matimage placed directly under the answer block rely on a
                ' response_label having already added entries. With empty lists, the Count - 1
                ' index is out of range.
                If oSlide.AnsText(oSlide.AnsText.Count - 1) = "" Then
                    oSlide.AnsText(oSlide.AnsText.Count - 1) = a.InnerText
                Else
                    If oSlide.AnsText.Item(oSlide.AnsText.Count - 1).ToString.StartsWith("Picture Choice") Then
                        'don't concatenate text to picture choice
                    Else
                        oSlide.AnsText(oSlide.AnsText.Count - 1) = oSlide.AnsText(oSlide.AnsText.Count - 1) & a.InnerText
                    End If
                End If
            ElseIf a.Name.ToLower = "matimage" Then 'without response label
                oSlide.HasAnsPics = True
                If oSlide.AnsImages(oSlide.AnsImages.Count - 1) = "" Then
                    oSlide.AnsImages(oSlide.AnsImages.Count - 1) = ImagePath(a.Attributes.ItemOf("uri").Value.ToString)
                    'we don't have TEXT but ansText count should equal imagecount so insert a dummy label
                    oSlide.AnsText((oSlide.AnsText.Count - 1)) = "Picture Choice " + CStr(oSlide.AnsText.Count)
                Else
                    ' A further image appends a comma and the node's inner text to the stored
                    ' path, not its uri.
                    oSlide.AnsImages(oSlide.AnsImages.Count - 1) = oSlide.AnsImages(oSlide.AnsImages.Count - 1) & "," & a.InnerText
                End If
            Else
                ParseAnswerInfo(a, oSlide)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Joins the uri to ExtractPath with a backslash and resolves both to full paths before
    ''' comparing, so ".." segments are judged by where they lead; e.g. "..\x.png" resolves to
    ''' ExtractPath's parent and is rejected. The trailing separator on sBase stops a sibling folder
    ''' whose name merely begins the same way, and case is ignored. The unresolved joined path is
    ''' returned.
    ''' </summary>
    Private Function ImagePath(ByVal uri As String) As String
        Dim sPath As String = ExtractPath & "\" & uri
        Dim sBase As String = System.IO.Path.GetFullPath(ExtractPath & "\")
        If Not System.IO.Path.GetFullPath(sPath).StartsWith(sBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New System.IO.InvalidDataException("Image reference lies outside the package folder: " & uri)
        End If
        Return sPath
    End Function

    ''' <summary>
    ''' Gathers scoring values from resprocessing into AnsValue recursively, in document order.
    ''' ParseQuestionInfo must already have set SType and bMultiReponse for the multi-response count
    ''' and the fill-in-the-blank branches to apply.
    ''' </summary>
    Private Sub ParseAnswerValueInfo(ByVal oNode As XmlNode, ByRef oSlide As TPSlide)
        Dim q As XmlNode
        For Each q In oNode.ChildNodes
            If q.Name.ToLower = "setvar" Then
                If oSlide.AnsValue Is Nothing Then oSlide.AnsValue = New ArrayList
                oSlide.AnsValue.Add(q.InnerText)
                If oSlide.bMultiReponse Then
                    ' CDbl needs a numeric string. For example, setvar values 1, 0, 1 on a
                    ' multiple-response slide raise MultiResponse from 0 to 2, which
                    ' GetQuestionNode tests later.
                    If CDbl(q.InnerText) > 0 Then
                        oSlide.MultiResponse = oSlide.MultiResponse + 1
                    End If
                End If
            ElseIf q.Name.ToLower = "decvar" Then
                If oSlide.SType = "F" Then
                    ' at least for fill in the blank 9 we're going to cheat and just ges how many answer choices there will 
                    ' be by looking at the decvar maxvalue
                    If oSlide.AnsValue Is Nothing Then oSlide.AnsValue = New ArrayList
                    ' For fill in the blank, the decvar maxvalue attribute is stored as a value
                    ' entry, so that attribute must exist.
                    oSlide.AnsValue.Add(q.Attributes.ItemOf("maxvalue").Value)
                End If
            ElseIf q.Name.ToLower = "varequal" Then
                If oSlide.SType = "F" Then
                    If oSlide.AnsText Is Nothing Then oSlide.AnsText = New ArrayList
                    If oSlide.AnsAlias Is Nothing Then oSlide.AnsAlias = New ArrayList
                    ' Each fill-in answer goes into both AnsText and AnsAlias and counts as a
                    ' choice. AnsImages and AnsIDs are not extended here.
                    oSlide.AnsText.Add(q.InnerText)
                    oSlide.AnsAlias.Add(q.InnerText)
                    oSlide.AnswerCount += 1
                End If
            Else
                ParseAnswerValueInfo(q, oSlide)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Parses a QTI 1.1 section in one pass, following fixed node paths instead of the recursive
    ''' helpers, and adds each kept item to oSlides.
    ''' </summary>
    Private Sub ParseQTI_11(ByVal oNode As XmlNode)
        Dim bSkipped As Boolean = False
        Dim oChild, item, pres, qmaterial, oResp, ansPart, condPart As XmlNode
        Dim oSlide As New TPSlide

        ' Descends through first children only until it reaches a section node, so the document
        ' must have one on that path.
        While oNode.Name.ToLower <> "section"
            oNode = oNode.ChildNodes(0)
        End While
        ' oNode should be section node now
        For Each item In oNode.ChildNodes

            If item.Name.ToLower = "item" Then ' question data
                oSlide = New TPSlide
                bSkipped = False
                iSlideCnt = iSlideCnt + 1
                ' Title substrings choose the type in this order, so a title containing both
                ' "essay" and "multiple choice" becomes "Q". The title attribute must exist.
                If item.Attributes.ItemOf("title").Value.ToLower.Contains("multiple choice") Or _
                            item.Attributes.ItemOf("title").Value.ToLower.Contains("true false") Then
                    oSlide.SType = "Q"
                ElseIf item.Attributes.ItemOf("title").Value.ToLower.Contains("essay") Then
                    oSlide.SType = "E"
                ElseIf item.Attributes.ItemOf("title").Value.ToLower.Contains("fill in the blank") Then
                    oSlide.SType = "F"
                ElseIf item.Attributes.ItemOf("title").Value.ToLower.Contains("multiple response") Then
                    oSlide.SType = "U"
                Else
                    If item.Attributes.ItemOf("title").Value.ToLower.Contains("matching") Then
                        ' Matching and algorithmic items are dropped outright and iSlideCnt keeps
                        ' its increment. Other unknown titles are parsed but not added, and their
                        ' increment is undone.
                        Continue For
                    ElseIf item.Attributes.ItemOf("title").Value.ToLower.Contains("algorithmic question") Then
                        Continue For
                    Else
                        bSkipped = True
                        iSlideCnt = iSlideCnt - 1
                    End If
                End If
                If Not bSkipped Then
                    oSlide.StandardsString = ""
                    Dim gui As System.Guid = System.Guid.NewGuid()
                    ' QID is a fresh GUID written as 32 hex digits without dashes.
                    oSlide.QID = gui.ToString().Replace("-", "")
                    ' changing this patially from 0 to 1 as a default, although for a multiple choice you can choose more than one answer, there doesn't seem to be a way to identine the true false question which only has one answer
                    oSlide.MultiResponse = 1
                    oSlide.HasAnsPics = False
                End If
                For Each oChild In item
                    If oChild.Name.ToLower = "presentation" Then ' contains question and answer info
                        For Each pres In oChild
                            If pres.Name.ToLower = "material" Then ' contains question 
                                For Each qmaterial In pres.ChildNodes
                                    If qmaterial.Name.ToLower = "mattext" Then ' this has question text or answer text
                                        If oSlide.QuesText Is Nothing Then oSlide.QuesText = ""
                                        If oSlide.QuesText = "" Then
                                            oSlide.QuesText = qmaterial.InnerText
                                        Else
                                            oSlide.QuesText = oSlide.QuesText + qmaterial.InnerText
                                        End If
                                    ElseIf qmaterial.Name.ToLower = "matimage" Then
                                        If oSlide.QuesImages Is Nothing Then oSlide.QuesImages = New ArrayList
                                        oSlide.QuesImages.Add(ImagePath(qmaterial.Attributes.ItemOf("uri").InnerText))
                                    End If
                                Next
                            ElseIf pres.Name.ToLower = "response_lid" Then ' contains answer choices
                                ' Only the first child of response_lid is examined, so a
                                ' render_fib there yields no answer entries.
                                oResp = pres.ChildNodes(0) ' render_choice for most multiple choice, render_fib for fill in the blank
                                If oResp.Name.ToLower = "render_choice" Then
                                    For Each qmaterial In oResp ' each one of these eventually has 1 answer choice or correct answer value in it as described below
                                        If qmaterial.Name.ToLower = "response_label" Then
                                            ' The label's first child must be the material node;
                                            ' otherwise the label is ignored.
                                            qmaterial = qmaterial.ChildNodes(0) ' material
                                            If qmaterial.Name.ToLower = "material" Then
                                                If oSlide.AnsText Is Nothing Then oSlide.AnsText = New ArrayList
                                                If oSlide.AnsImages Is Nothing Then oSlide.AnsImages = New ArrayList
                                                If oSlide.AnsAlias Is Nothing Then oSlide.AnsAlias = New ArrayList
                                                If oSlide.AnsIDs Is Nothing Then oSlide.AnsIDs = New ArrayList
                                                ' Uses the same placeholder scheme as
                                                ' ParseAnswerInfo: one empty entry per list, after
                                                ' which only the last entry is filled.
                                                oSlide.AnsText.Add("")
                                                oSlide.AnsImages.Add("")
                                                oSlide.AnsAlias.Add("")
                                                oSlide.AnsIDs.Add("")
                                                oSlide.AnswerCount = oSlide.AnswerCount + 1
                                                For Each ansPart In qmaterial.ChildNodes ' mattext for one or more mattext answers, matimage for one containing one or more image files
                                                    If ansPart.Name.ToLower = "mattext" Then
                                                        'answer text
                                                        If oSlide.AnsText(oSlide.AnsText.Count - 1) = "" Then
                                                            oSlide.AnsText(oSlide.AnsText.Count - 1) = ansPart.InnerText
                                                        Else
                                                            oSlide.AnsText(oSlide.AnsText.Count - 1) = oSlide.AnsText(oSlide.AnsText.Count - 1) & ansPart.InnerText
                                                        End If
                                                    ElseIf ansPart.Name.ToLower = "matimage" Then
                                                        'answer image
                                                        oSlide.HasAnsPics = True
                                                        If oSlide.AnsImages(oSlide.AnsImages.Count - 1) = "" Then
                                                            oSlide.AnsImages(oSlide.AnsImages.Count - 1) = ImagePath(ansPart.Attributes.ItemOf("uri").Value.ToString)
                                                            ' An image replaces any earlier text with "Picture
                                                            ' Choice N", N being the choice's 1-based position;
                                                            ' text that comes later is still appended to it.
                                                            oSlide.AnsText(oSlide.AnsText.Count - 1) = "Picture Choice " + CStr(oSlide.AnsText.Count)
                                                        Else
                                                            oSlide.AnsImages(oSlide.AnsImages.Count - 1) = oSlide.AnsImages(oSlide.AnsImages.Count - 1) & "," & ansPart.InnerText
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    ElseIf oChild.Name.ToLower = "resprocessing" Then 'contains answer values
                        For Each qmaterial In oChild.ChildNodes
                            ' The outcomes node is skipped. Only setvar inside respcondition is
                            ' recorded, in document order, with no link to a particular choice
                            ' index.
                            If qmaterial.Name.ToLower = "outcomes" Then
                            ElseIf qmaterial.Name.ToLower = "respcondition" Then
                                For Each condPart In qmaterial.ChildNodes ' setvar will have value info
                                    If condPart.Name.ToLower = "setvar" Then   'these may occur many times per answer but we want the last one I think
                                        If oSlide.AnsValue Is Nothing Then oSlide.AnsValue = New ArrayList
                                        ' 1 is a correct answer, 0 is not
                                        ' for multiple choice single answer, when there are multiple answers the responses are keyed with the x.100 division
                                        ' correct answer will have .100 after the index number and incorrect answer will have.000
                                        oSlide.AnsValue.Add(condPart.InnerText)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
                ' Slides with unrecognised titles were fully parsed but are discarded here.
                If Not bSkipped Then oSlides.Add(oSlide)
            End If 'item
        Next
    End Sub
End Class
End Namespace
