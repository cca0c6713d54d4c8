Imports System
Imports System.Collections
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography

Public Class QPParser

    ''' <summary>
    ''' Full path of the bundle's question XML. OpenIt sets it only when the first bundled file is
    ''' named QuestionData.xml, and ParseIt returns QP_FileNotFound while it is empty or points at
    ''' no file.
    ''' </summary>
    Public m_ofilename As String = ""
    ''' <summary>
    ''' Being Shared, it holds the bundle folder from the most recent OpenIt on any instance.
    ''' QPQuestion prepends it to img src paths in LoadChildNodes and strips it again in
    ''' ReinsertImages.
    ''' </summary>
    Public Shared m_oPath As String = "" 'path to the directory with pictures

    Public QuestionList As QPQuestionList
    ''' <summary>
    ''' Holds one TPSlide per question, in QuestionList order. ConvertToTPSlide rebuilds it from
    ''' scratch each time ParseIt finds a non-empty question section.
    ''' </summary>
    Public QuestionListSlides As ArrayList

    ''' <summary>
    ''' Kept so that CloseIt cleans up the same bundle OpenIt opened. Calling CloseIt before OpenIt
    ''' meets a field that is still Nothing.
    ''' </summary>
    Private QLBundledFile As TPBundledFile
    ''' <summary>
    ''' Opens a bundle chosen through the filter and records the question file and its folder. When
    ''' a working path is given, it moves every other bundled file there, keeping its subfolder
    ''' layout. Nothing is done when Open returns Nothing or the bundle lists no files.
    ''' </summary>
    Sub OpenIt(ByVal sFilter As String, Optional ByVal sWorkingPath As String = Nothing)
        'copy resources to working area
        QLBundledFile = New TPBundledFile()
        QLBundledFile.Filter = sFilter

        If Not (QLBundledFile.Open() Is Nothing) Then
            If (QLBundledFile.Files.Count() > 0) Then

                ' Keeps the text after the last backslash, so "C:\tmp\QuestionData.xml" gives
                ' "QuestionData.xml". Only the first listed file is checked; if the question file
                ' sits elsewhere in the list, m_ofilename keeps its earlier value.
                Dim sFName = QLBundledFile.Files.Item(0).Substring(QLBundledFile.Files.Item(0).LastIndexOf("\") + 1)
                If sFName = "QuestionData.xml" Then
                    Try
                        m_ofilename = QLBundledFile.Files.Item(0)
                        m_oPath = QLBundledFile.FilePath
                    Catch ex As Exception

                    End Try
                End If

                ' sWorkingPath is joined to relative names by plain concatenation, so it needs a
                ' trailing backslash. For example, "C:\work\" plus "img\a.png" gives
                ' "C:\work\img\a.png".
                If sWorkingPath <> Nothing Then
                    If Not System.IO.Directory.Exists(sWorkingPath) Then
                        System.IO.Directory.CreateDirectory(sWorkingPath)
                    End If
                    For Each sFileName As String In QLBundledFile.Files
                        If Not sFileName.EndsWith("QuestionData.xml") Then
                            'find out how the file name needs to be transformed from the base path to the working area path
                            Dim sFileBase As String = Replace(sFileName, (QLBundledFile.FilePath + "\"), "", 1, -1, CompareMethod.Binary)
                            ' A file whose relative path would resolve outside the working folder
                            ' is skipped and stays in the bundle folder.
                            If Not IsWithinFolder(sWorkingPath, sFileBase) Then
                                Continue For
                            End If
                            Dim sFileSections() As String = Split(sFileBase, "\", -1, CompareMethod.Binary)
                            Dim sBPath As String = ""
                            ' Creates each parent folder in turn and stops before the last
                            ' section, which is the file name. For "img\sub\a.png" it ensures
                            ' "img\" and then "img\sub\".
                            For iNdx As Integer = 0 To sFileSections.Length - 2
                                sBPath += sFileSections(iNdx) + "\"
                                If Not System.IO.Directory.Exists(sWorkingPath + sBPath) Then
                                    System.IO.Directory.CreateDirectory(sWorkingPath + sBPath)
                                End If
                            Next

                            ' A file already present in the working area wins, and the bundled
                            ' copy is left where it was. Otherwise Move takes the file out of the
                            ' bundle folder.
                            If Not System.IO.File.Exists(sWorkingPath + sFileBase) Then
                                System.IO.File.Move(sFileName, sWorkingPath + sFileBase)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False for an empty or rooted relative path, or for one with a ".." segment when
    ''' split on either slash. Otherwise it resolves folder plus relative path and requires the full
    ''' result to begin with the folder's full path, ignoring case.
    ''' </summary>
    Private Shared Function IsWithinFolder(ByVal sFolder As String, ByVal sRelative As String) As Boolean
        If String.IsNullOrEmpty(sRelative) OrElse Path.IsPathRooted(sRelative) Then Return False
        For Each sPart As String In sRelative.Split(New Char() {"\"c, "/"c})
            If sPart.Trim() = ".." Then Return False
        Next
        Dim sBase As String = Path.GetFullPath(sFolder)
        Return Path.GetFullPath(sFolder + sRelative).StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Releases whatever the bundle opened by OpenIt holds; run it once the extracted files are no
    ''' longer needed.
    ''' </summary>
    Sub CloseIt()
        QLBundledFile.Cleanup()
    End Sub

    ''' <summary>
    ''' ParseIt reports one of these values. Each lower-case alias equals one of the QP_ members, so
    ''' a comparison against either name gives the same result.
    ''' </summary>
    Public Enum QPError
        QP_NoErrors
        QP_FileNotFound
        QP_FileNotLoaded
        QP_NoQuestions
        QP_Other
        ' The names 014's importer (ZipParser.QPAndExamView.vb) reads, for the same values.
        success = QP_NoErrors
        flnf = QP_FileNotFound
        flformat = QP_FileNotLoaded
        flcorrupt = QP_NoQuestions
        Random = QP_Other
    End Enum

    ''' <summary>
    ''' ParseIt passes these two arrays to AESEncryption when it meets a wrapped file. They are
    ''' public instance fields, so a caller can assign other arrays before calling ParseIt.
    ''' </summary>
    Public kKEY() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    Public kIV() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' Loads m_ofilename and, if the root is a "securefile", decrypts it and reloads the document
    ''' from the result. It then reads the "questionlist" root, whose first child holds questions
    ''' and whose second child, if any, holds groups. Any exception along the way returns QP_Other.
    ''' </summary>
    Function ParseIt() As QPError
        Dim oDoc As XmlDocument = New XmlDocument()
        ' With no resolver, external resources that the file refers to are not fetched while it
        ' loads.
        oDoc.XmlResolver = Nothing
        Dim oRoot As XmlElement
        Dim oQString As XmlNode
        Dim oGString As XmlNode
        Dim oQues As XmlNode

        Dim oGrp As XmlNode
        Try
            If System.IO.File.Exists(m_ofilename) Then
                oDoc.Load(m_ofilename)
                If oDoc Is Nothing Then
                    Return QPError.QP_FileNotLoaded
                End If
            Else
                Return QPError.QP_FileNotFound
            End If

            ' For a wrapped file, the decrypted text replaces the whole document, so the
            ' questionlist lookup below reads the decrypted XML. A securefile root without a type
            ' attribute throws, which yields QP_Other.
            oRoot = oDoc.SelectSingleNode("securefile")
            If Not oRoot Is Nothing Then
                Select Case oRoot.Attributes("type").Value
                    Case "TurningPoint Question File"
                        'The file is either a question file or a question pool.  Import okay.
                        'Decrypt the contents of oRoot, and pass the contents to questiondoc 
                        Dim aescrypto As New AESEncryption(kKEY, kIV)
                        Dim decryptedstring As String
                        Dim encryptedstring As String
                        encryptedstring = oRoot.InnerText
                        decryptedstring = aescrypto.Decrypt(encryptedstring)


                        oDoc.LoadXml(decryptedstring)

                    Case Else
                        Return QPError.QP_NoQuestions

                End Select
            End If

            ' A document without a questionlist root leaves oRoot Nothing, and the Count access
            ' throws, giving QP_Other. An empty questionlist leaves oQString Nothing, so ParseIt
            ' returns QP_NoErrors with an empty QuestionList and leaves QuestionListSlides as it
            ' was.
            oRoot = oDoc.SelectSingleNode("questionlist")
            If (oRoot.ChildNodes.Count > 0) Then
                oQString = oRoot.ChildNodes.Item(0)
                If (oQString.ChildNodes.Count = 0) Then Return QPError.QP_NoQuestions
            End If

            ' Groups are read only when there are exactly two children; with three or more, no
            ' group node is taken.
            If (oRoot.ChildNodes.Count = 2) Then
                oGString = oRoot.ChildNodes.Item(1)
            End If

            QuestionList = New QPQuestionList()

            'Start reading In from the document
            If Not (oQString Is Nothing) Then
                ' Each question gets its attributes first and its child nodes second.
                ' ConvertToTPSlide runs only after the loop because it walks the whole
                ' QuestionList.
                For Each oQues In oQString.ChildNodes
                    Dim Quest As QPQuestion = GetQuestionAttributes(oQues)
                    Quest.LoadChildNodes(oQues)

                    QuestionList.AddQuestion(Quest)
                Next
                ConvertToTPSlide()
            End If
            If Not (oGString Is Nothing) Then
                For Each oGrp In oGString.ChildNodes
                    QuestionList.AddQuestionGroup(New QPQuestionGroup(oGrp))
                Next
            End If
            Return QPError.QP_NoErrors
        Catch ex As Exception
            Return QPError.QP_Other
        Finally
            'lastly clean it all up
            oDoc = Nothing
            oRoot = Nothing
            oQString = Nothing
            oGString = Nothing
            oQues = Nothing
            oGrp = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes the id attribute as the question's Guid, or a new random Guid when it is absent; a
    ''' malformed id throws, which ParseIt turns into QP_Other. The type comes from the type
    ''' attribute, and without one it stays Unknown as the constructor set it. LoadAttributes then
    ''' reads the remaining attributes.
    ''' </summary>
    Function GetQuestionAttributes(ByVal oQues As XmlNode) As QPQuestion
        Dim oID As Guid
        Dim qt As QuestionType
        If Not (oQues.Attributes("id") Is Nothing) Then
            oID = New Guid(oQues.Attributes("id").Value)
        Else
            oID = Guid.NewGuid()
        End If

        Dim oQuestion As QPQuestion = New QPQuestion(oID)
        If Not (oQues.Attributes("type") Is Nothing) Then
            oQuestion.Type = QPQuestion.GetQuestionTypeEnum(oQues.Attributes("type").Value)
        Else
            qt = QuestionType.Unknown
        End If

        oQuestion.LoadAttributes(oQues)

        Return oQuestion
    End Function
    'This should be part of a Controller object (not the model).
    Public Slide As TPSlide
    Public DEL1 As String = "|smicln|"
    ''' <summary>
    ''' Copies each question into a TPSlide and maps its type to a letter code. ArrayList fields
    ''' stay Nothing when the question has no images or answers. Images of all answers go into one
    ''' flat AnsFileName list, so answers holding 2 and 1 images give 3 entries with no boundary
    ''' between them.
    ''' </summary>
    Sub ConvertToTPSlide()
        Dim I As Integer, J As Integer
        Dim m As Integer = 0
        QuestionListSlides = New ArrayList

        For J = 0 To QuestionList.QuestionCount - 1
            Dim qp As QPQuestion = QuestionList(J)
            ' TPSlide is a Structure, so ArrayList.Add stores a boxed copy. The next assignment to
            ' Slide therefore does not change slides already stored.
            Slide = New TPSlide
            Slide.bComplexAnswers = 0

            Slide.QID = qp.ID.ToString
            Slide.QuesText = qp.HTMLText
            Slide.QuesAlias = qp.Text
            For I = 0 To qp.ImageCount - 1
                If Slide.QuesImages Is Nothing Then Slide.QuesImages = New ArrayList
                Slide.QuesImages.Add(qp.Image(I))
            Next
            Slide.StandardsString = qp.GetStandardsString()
            ' With exactly one image, its path is also kept as the question's file name. With zero
            ' or several images, QuesFileName stays Nothing.
            If (qp.ImageCount() = 1) Then 'Dev decided to stop using QuesImages and just put everything in the html
                Slide.QuesFileName = qp.Image(0)
            End If
            If qp.IsImage() Then
                Slide.QuesImagePos = "F"
            End If

            Slide.SType = ConvertType(qp.Type)
            Slide.MultiResponse = qp.MultiResponse()
            Slide.AnswerCount = qp.AnswerCount

            For I = 0 To qp.AnswerCount - 1
                If Slide.AnsText Is Nothing Then Slide.AnsText = New ArrayList
                If Slide.AnsValue Is Nothing Then Slide.AnsValue = New ArrayList
                If Slide.AnsFileName Is Nothing Then Slide.AnsFileName = New ArrayList
                If Slide.AnsAlias Is Nothing Then Slide.AnsAlias = New ArrayList

                Slide.AnsText.Add(qp.Answer(I).HTMLText)
                Slide.AnsAlias.Add(qp.Answer(I).Text)
                Slide.AnsValue.Add(qp.Answer(I).AnswerValue)
                m = 0
                ' Copies each of this answer's images in order, m running from 0 to ImageCount -
                ' 1.
                While qp.Answer(I).ImageCount > 0 And m < qp.Answer(I).ImageCount
                    Slide.AnsFileName.Add(qp.Answer(I).Image(m))
                    m = m + 1
                End While
                ' Every answer writes the same question-level value, so a question without answers
                ' keeps the False set at the start of the loop.
                Slide.bComplexAnswers = qp.ComplexAnswers
            Next
            QuestionListSlides.Add(Slide)
        Next
    End Sub
    ''' <summary>
    ''' Maps a question type to a one-letter code. Unknown and any unlisted type fall back to "Q",
    ''' the same code as MultiChoice.
    ''' </summary>
    Function ConvertType(type As QuestionType) As String
        Select Case type
            Case QuestionType.Essay
                Return "E"
            Case QuestionType.MultiChoice
                Return "Q"
            Case QuestionType.Numeric
                Return "N"
            Case QuestionType.ShortAnswer
                Return "F"
            Case QuestionType.Matching
                Return "H"
            Case QuestionType.Unknown
                Return "Q"
            Case Else
                Return "Q"
        End Select

        'Not implemented in Turning:
        'Multi-Select
        'Double

        'Not implemented yet:
        'Fill In the Blank
        'Ranking
        'Sketch

    End Function

    Structure TPResponseConditions
        Dim TPPoints As Double 'Not used in QRT
        Dim TPAnswers() As String
    End Structure
    ''' <summary>
    ''' Flat record of one question as built by ConvertToTPSlide. AnsText, AnsAlias and AnsValue get
    ''' one entry per answer at matching indexes, and each ArrayList stays Nothing until its first
    ''' item is added.
    ''' </summary>
    Structure TPSlide
        'Question elements
        Dim QuesText As String
        Dim QuesAlias As String
        Dim QuesFileName As String
        Dim QuesImagePos As String
        Dim QID As String

        Dim SType As String 'Char 'Question type
        Dim STopic As String 'Not used in QRT but needed for TP (convert Turning classifications to Turning categories) 'Question classifications
        Dim STopicID As String
        Dim MultiResponse As Integer
        Dim bMultiReponse As Boolean

        'Answers
        Dim AnswerCount As Integer
        Dim AnsText As ArrayList
        Dim AnsAlias As ArrayList
        Dim AnsValue As ArrayList
        Dim AnsFileName As ArrayList
        Dim AnsInlineData As ArrayList

        Dim StandardsString As String
        'Points Question-related
        Dim AnswerConditions() As TPResponseConditions 'Not used in QRT
        'Matching questions
        Dim AnsIDs As ArrayList
        Dim AnsImages As ArrayList
        'images
        Dim QuesImages As ArrayList
        Dim HasAnsPics As Boolean
        'complex answers flag
        Dim bComplexAnswers As Boolean
    End Structure

End Class
