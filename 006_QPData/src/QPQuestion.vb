Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml

''' <summary>
''' One question read from a question node: plain and HTML text, images, answers or a numeric
''' answer, classifications and standards. Save writes it back in the same element layout that
''' LoadAttributes and LoadChildNodes read.
''' </summary>
Public Class QPQuestion
    Dim _ID As Guid
    Dim _Type As QuestionType
    Dim _BulletType As AnswerBulletType
    Dim _GroupID As Guid
    Dim _CorrectValue As Double
    Dim _Incorrectvalue As Double
    Dim _IsImage As Boolean
    Dim _MultiResponse As Integer
    Dim _ComplexAnswers As Boolean
    ''' <summary>
    ''' Maps each attribute name of the "classification" child to its value. Save writes them back
    ''' as attributes of a single element.
    ''' </summary>
    Dim _Classifications As Dictionary(Of String, String)
    Dim _Text As String
    Dim _HTMLText As String
    Dim _AnswersAllImages As Boolean
    Dim _Answers As List(Of QPAnswer)
    Dim _NumericAnswer As QPNumericAnswer
    ''' <summary>
    ''' Maps a standard's Guid to its text. Adding an existing key through AddStandard is refused,
    ''' while LoadChildNodes throws on a duplicate id.
    ''' </summary>
    Dim _Standards As Dictionary(Of Guid, String)
    ''' <summary>
    ''' Holds image paths taken from img tags, in the order the tags appear. LoadChildNodes stores
    ''' them with the shared bundle folder prefixed, and ReinsertImages strips that prefix again.
    ''' </summary>
    Dim _Images As List(Of String)

    ''' <summary>
    ''' GetStandardsString uses these two values: DEL3 sits between a standard's text and its id,
    ''' and DEL1 ends each entry.
    ''' </summary>
    Public DEL1 As String = "|smicln|"
    Public DEL3 As String = "|slsh|"

    ''' <summary>
    ''' The ID is fixed here and never changes. GroupID starts as the empty Guid and keeps it unless
    ''' LoadAttributes finds a usable groupid.
    ''' </summary>
    Sub New(ByVal ID As Guid)
        _ID = ID
        _Type = QuestionType.Unknown
        _GroupID = New Guid
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Sets correct value 1, incorrect value 0, one response and upper-case letter bullets. Every
    ''' collection is created here, so later Add calls never meet Nothing.
    ''' </summary>
    Private Sub SetDefaults()
        _BulletType = AnswerBulletType.AlphaUpper
        _CorrectValue = 1
        _Incorrectvalue = 0
        _IsImage = False
        _MultiResponse = 1
        _Text = ""
        _HTMLText = ""
        _Classifications = New Dictionary(Of String, String)
        _AnswersAllImages = False
        _Answers = New List(Of QPAnswer)
        _NumericAnswer = New QPNumericAnswer
        _Standards = New Dictionary(Of Guid, String)
        _Images = New List(Of String)
        _ComplexAnswers = False
    End Sub

    Public ReadOnly Property ID() As Guid
        Get
            Return _ID
        End Get
    End Property

    Public Property Type() As QuestionType
        Get
            Return _Type
        End Get
        Set(ByVal value As QuestionType)
            _Type = value
        End Set
    End Property

    Public Property BulletType() As AnswerBulletType
        Get
            Return _BulletType
        End Get
        Set(ByVal value As AnswerBulletType)
            _BulletType = value
        End Set
    End Property

    Public Property GroupID() As Guid
        Get
            Return _GroupID
        End Get
        Set(ByVal value As Guid)
            _GroupID = value
        End Set
    End Property

    Public Property CorrectValue() As Double
        Get
            Return _CorrectValue
        End Get
        Set(ByVal value As Double)
            _CorrectValue = value
        End Set
    End Property

    Public Property IncorrectValue() As Double
        Get
            Return _Incorrectvalue
        End Get
        Set(ByVal value As Double)
            _Incorrectvalue = value
        End Set
    End Property

    Public Property IsImage() As Boolean
        Get
            Return _IsImage
        End Get
        Set(ByVal value As Boolean)
            _IsImage = value
        End Set
    End Property

    Public Property MultiResponse() As Integer
        Get
            Return _MultiResponse
        End Get
        Set(ByVal value As Integer)
            _MultiResponse = value
        End Set
    End Property
    ''' <summary>
    ''' The property is typed Integer while the field is Boolean. VB therefore returns -1 for True
    ''' and 0 for False, and any non-zero value set here becomes True.
    ''' </summary>
    Public Property ComplexAnswers() As Integer
        Get
            Return _ComplexAnswers
        End Get
        Set(ByVal value As Integer)
            _ComplexAnswers = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    Public Property HTMLText() As String
        Get
            Return _HTMLText
        End Get
        Set(ByVal value As String)
            _HTMLText = value
        End Set
    End Property

    Public ReadOnly Property Classifications() As Dictionary(Of String, String)
        Get
            Return _Classifications
        End Get
    End Property

    ''' <summary>
    ''' This is the default property, so q("key") returns "" for a missing key instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Classification(ByVal PropertyKey As String) As String
        Get
            If _Classifications.ContainsKey(PropertyKey) Then
                Return _Classifications.Item(PropertyKey)
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property ClassificationCount() As Integer
        Get
            Return _Classifications.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no standard has this id.
    ''' </summary>
    Public ReadOnly Property Standard(ByVal ID As Guid) As String
        Get
            If _Standards.ContainsKey(ID) Then
                Return _Standards.Item(ID)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property StandardCount() As Integer
        Get
            Return _Standards.Count
        End Get
    End Property

    ''' <summary>
    ''' An index at or past the count gives Nothing. A negative index is not caught here and throws
    ''' from the List.
    ''' </summary>
    Public ReadOnly Property Answer(ByVal Index As Integer) As QPAnswer
        Get
            If Index < _Answers.Count Then
                Return _Answers.Item(Index)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Image(ByVal Index As Integer) As String
        Get
            If Index < _Images.Count Then
                Return _Images.Item(Index)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property AnswerCount() As Integer
        Get
            Return _Answers.Count
        End Get
    End Property

    Public Property AnswersAllImages() As Boolean
        Get
            Return _AnswersAllImages
        End Get
        Set(ByVal value As Boolean)
            _AnswersAllImages = value
        End Set
    End Property

    Public ReadOnly Property ImageCount() As Integer
        Get
            Return _Images.Count
        End Get
    End Property

    ''' <summary>
    ''' The first text stored for an id is kept; a second add with the same id returns False and
    ''' changes nothing.
    ''' </summary>
    Public Function AddStandard(ByVal ID As Guid, ByVal Text As String) As Boolean
        If Not _Standards.ContainsKey(ID) Then
            _Standards.Add(ID, Text)
            Return True
        End If
        Return False
    End Function

    Public Function RemoveStandard(ByVal ID As Guid) As Boolean
        If _Standards.ContainsKey(ID) Then
            _Standards.Remove(ID)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Takes a Guid and behaves exactly like RemoveStandard.
    ''' </summary>
    Public Function RemoveStandardAtIndex(ByVal ID As Guid) As Boolean
        If _Standards.ContainsKey(ID) Then
            _Standards.Remove(ID)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Concatenates each standard as text, DEL3, id, DEL1, in dictionary enumeration order.
    ''' Standards "A" and "B" give "A|slsh|" + idA + "|smicln|B|slsh|" + idB + "|smicln|", with a
    ''' trailing DEL1. With no standards the result is an empty string.
    ''' </summary>
    Public Function GetStandardsString() As String
        Dim sStandardsString As String = ""
        For Each ID As Guid In _Standards.Keys
            sStandardsString += _Standards.Item(ID) + DEL3
            sStandardsString += ID.ToString + DEL1
        Next
        Return sStandardsString
    End Function
    Public Function AddClassification(ByVal PropertyKey As String, ByVal PropertyValue As String) As Boolean
        If Not _Classifications.ContainsKey(PropertyKey) Then
            _Classifications.Add(PropertyKey, PropertyValue)
            Return True
        End If
        Return False
    End Function

    Public Function RemoveClassification(ByVal PropertyKey As String) As Boolean
        If _Classifications.ContainsKey(PropertyKey) Then
            _Classifications.Remove(PropertyKey)
            Return True
        End If
        Return False
    End Function

    Public Function RemoveClassificationAtIndex(ByVal ID As String) As Boolean
        If _Classifications.ContainsKey(ID) Then
            _Classifications.Remove(ID)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' No duplicate check is made, so the same answer can be added twice, and the result is always
    ''' True.
    ''' </summary>
    Public Function AddAnswer(ByVal Answer As QPAnswer) As Boolean
        _Answers.Add(Answer)
        Return True
    End Function

    Public Function RemoveAnswerAtIndex(ByVal Index As Integer) As Boolean
        If Index < _Answers.Count Then
            _Answers.RemoveAt(Index)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Exact, case-sensitive duplicates are refused and return False.
    ''' </summary>
    Public Function AddImage(ByVal ImageName As String) As Boolean
        If Not _Images.Contains(ImageName) Then
            _Images.Add(ImageName)
            Return True
        End If
        Return False
    End Function

    Public Function RemoveImage(ByVal ImageName As String) As Boolean
        If _Images.Contains(ImageName) Then
            _Images.Remove(ImageName)
            Return True
        End If
        Return False
    End Function

    Public Function RemoveImageAtIndex(ByVal Index As Integer) As Boolean
        If Index < _Images.Count Then
            _Images.RemoveAt(Index)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Replaces each "[IMAGE]" marker, leftmost first, with an img tag for the next image in
    ''' _Images. Images left without a marker are dropped, because _Images is replaced by the list
    ''' of images used. With "x[IMAGE]y[IMAGE]" and images P\a.png and P\b.png, the HTML becomes
    ''' x&lt;img src="a.png"&gt;y&lt;img src="b.png"&gt; and _Images becomes {a.png, b.png}.
    ''' </summary>
    Public Sub ReinsertImages()
        'images might be in different order that they appear in the html!

        'reinsert and clean
        Dim lsNewImg As New List(Of String)

        While _HTMLText.Contains("[IMAGE]")
            ' Once images run out, any remaining markers stay in the HTML. The inserted tags
            ' contain no marker, so the loop always ends.
            If _Images.Count <= 0 Then Exit While
            Dim iNdx As Integer = -1
            iNdx = _HTMLText.IndexOf("[IMAGE]")
            ' Prefix stripping depends on the shared folder still matching the one in place when
            ' the images were loaded; a path with another prefix is written as it stands.
            If _Images(0).Contains(QPParser.m_oPath + "\") Then
                _Images(0) = _Images(0).Replace(QPParser.m_oPath + "\", "")
            End If
            Dim sInsert As String = "<img src=""" & _Images(0).ToString & """>"

            ' The 7 is the length of "[IMAGE]", so exactly the marker is cut before the tag is
            ' inserted at the same index.
            _HTMLText = _HTMLText.Remove(iNdx, 7)
            _HTMLText = _HTMLText.Insert(iNdx, sInsert)
            lsNewImg.Add(_Images(0))
            _Images.RemoveAt(0)
        End While

        _Images = lsNewImg

    End Sub

    ''' <summary>
    ''' Matching is exact and case-sensitive, so for example "multichoice" maps to Unknown.
    ''' </summary>
    Public Shared Function GetQuestionTypeEnum(ByVal QuestionTypeString As String) As QuestionType
        Select Case QuestionTypeString
            Case "MultiChoice"
                Return QuestionType.MultiChoice
            Case "ShortAnswer"
                Return QuestionType.ShortAnswer
            Case "Essay"
                Return QuestionType.Essay
            Case "Matching"
                Return QuestionType.Matching
            Case "Numeric"
                Return QuestionType.Numeric
            Case Else
                Return QuestionType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' "1" and any other unlisted string map to NumericOneBased. This makes it the inverse of
    ''' GetBulletType, which writes "1" for that case.
    ''' </summary>
    Public Shared Function GetBulletTypeEnum(ByVal BulletTypeString As String) As AnswerBulletType
        Select Case BulletTypeString
            Case "0"
                Return AnswerBulletType.NumericZeroBased
            Case "A"
                Return AnswerBulletType.AlphaUpper
            Case "a"
                Return AnswerBulletType.AlphaLower
            Case "I"
                Return AnswerBulletType.RomanUpper
            Case "i"
                Return AnswerBulletType.RomanLower
            Case Else
                Return AnswerBulletType.NumericOneBased
        End Select
    End Function

    ''' <summary>
    ''' The bullettype, correctvalue, incorrectvalue, isimage and multiresponse attributes must all
    ''' be present, since a missing one throws on .Value. The values go through VB's implicit string
    ''' conversions, so non-numeric values or an isimage other than a Boolean string throw. Val is
    ''' lenient: "3x" gives 3 and text with no leading number gives 0.
    ''' </summary>
    Public Sub LoadAttributes(ByVal oRoot As XmlNode)
        BulletType = GetBulletTypeEnum(oRoot.Attributes("bullettype").Value)
        If Not (oRoot.Attributes("groupid") Is Nothing) Then
            ' A groupid of "0" or empty leaves GroupID at the value set by the constructor; any
            ' other text must parse as a Guid or it throws.
            If oRoot.Attributes("groupid").Value <> "0" Then
                If oRoot.Attributes("groupid").Value <> "" Then
                    GroupID = New Guid(oRoot.Attributes("groupid").Value)
                End If
            End If
        End If
        CorrectValue = oRoot.Attributes("correctvalue").Value
        IncorrectValue = oRoot.Attributes("incorrectvalue").Value
        IsImage = oRoot.Attributes("isimage").Value
        MultiResponse = Val(oRoot.Attributes("multiresponse").Value)
        If Not (oRoot.Attributes("complexanswers") Is Nothing) Then
            ComplexAnswers = CBool(oRoot.Attributes("complexanswers").Value)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on each child's element name and ignores names it does not know. Duplicate
    ''' classification names or standard ids throw from Dictionary.Add, which ParseIt reports as
    ''' QP_Other.
    ''' </summary>
    Public Sub LoadChildNodes(ByVal oRoot As XmlNode)
        Dim oChild As XmlNode
        For Each oChild In oRoot.ChildNodes
            Dim oAtt As XmlAttribute

            Select Case oChild.Name
                Case "classification"
                    For Each oAtt In oChild.Attributes
                        _Classifications.Add(oAtt.Name, oAtt.Value)
                    Next
                Case "questiontext"
                    Text = oChild.InnerText
                Case "questionhtml"
                    HTMLText = oChild.InnerText
                    ' Each pass swaps one img tag for an "[IMAGE]" marker and records the tag's
                    ' src path under the shared folder, with "/" turned into "\". The loop ends
                    ' because the marker contains no "<img". For example, <p><img
                    ' src="pics/a.png"></p> becomes <p>[IMAGE]</p> and records P\pics\a.png.
                    While HTMLText.Contains("<img")
                        Dim iBeg As Integer
                        Dim iBegpath As Integer
                        Dim iEnd As Integer

                        Dim sPath As String = ""
                        Dim sImg As String = ""

                        iBeg = -1
                        iBegpath = -1
                        iEnd = -1
                        sPath = ""

                        iBeg = HTMLText.IndexOf("<img")          'get start of img
                        If iBeg > -1 Then
                            iBegpath = HTMLText.IndexOf("src", iBeg) 'get start of img path
                        End If

                        ' The offset 5 skips the text src=" so the search starts inside the path.
                        ' The path then runs up to the next double quote.
                        If iBegpath > -1 Then iEnd = HTMLText.IndexOf("""", iBegpath + 5) 'get end of img path (usually last char " before >)
                        If iEnd > iBegpath Then
                            sPath = HTMLText.Substring(iBegpath + 5, iEnd - iBegpath - 5) 'get img path
                            _Images.Add(QPParser.m_oPath + "\" + sPath.Replace("/", "\")) 'add img to image node
                        End If

                        'at this point iEnd >= end of the img path, but does not have to be end of img tag

                        iEnd = HTMLText.IndexOf(">", If(iBegpath > -1, iBegpath, iBeg)) 'get end of img

                        ' The tag runs from "<img" through the first ">" after src, or after the
                        ' tag start when no src was found.
                        sImg = HTMLText.Substring(iBeg, iEnd - iBeg + 1) 'get the substring of the img

                        HTMLText = HTMLText.Remove(iBeg, sImg.Length).Insert(iBeg, "[IMAGE]")    'remove the img from the html, but insert a marker
                    End While

                Case "standards"
                    For Each oElm As XmlNode In oChild.ChildNodes
                        _Standards.Add(New Guid(oElm.Attributes("id").Value), oElm.InnerText)
                    Next
                Case "answers"
                    ' The allimages attribute is required on the answers element and must be a
                    ' Boolean string.
                    _AnswersAllImages = oChild.Attributes("allimages").Value
                    For Each oAns As XmlNode In oChild.ChildNodes
                        _Answers.Add(New QPAnswer(oAns))
                    Next
                Case "numericanswer"
                    ' A numericanswer child replaces the default numeric answer created in
                    ' SetDefaults.
                    _NumericAnswer = New QPNumericAnswer(oChild)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes a question element with its attributes and then children in a fixed order:
    ''' classification, questiontext, questionhtml, standards, images, and finally answers or
    ''' numericanswer. HTMLText holds "[IMAGE]" markers after LoadChildNodes until ReinsertImages
    ''' runs, and Save writes whichever form is current.
    ''' </summary>
    Public Function Save(ByVal oDoc As XmlDocument) As XmlElement
        Dim oQuestion As XmlElement = oDoc.CreateElement("question")
        oQuestion.SetAttribute("id", ID.ToString)
        oQuestion.SetAttribute("type", GetQuestionTypeString)
        oQuestion.SetAttribute("bullettype", GetBulletType)
        oQuestion.SetAttribute("groupid", GroupID.ToString)
        oQuestion.SetAttribute("correctvalue", CorrectValue.ToString)
        oQuestion.SetAttribute("incorrectvalue", IncorrectValue.ToString)
        oQuestion.SetAttribute("isimage", IsImage.ToString)
        oQuestion.SetAttribute("multiresponse", MultiResponse.ToString)
        ' Writes "True" or "False", which the CBool call in LoadAttributes reads back.
        oQuestion.SetAttribute("complexanswers", _ComplexAnswers.ToString)

        'Now create a child element for the classifications
        Dim oSubElm As XmlElement = oDoc.CreateElement("classification")
        For Each PropertyKey As String In _Classifications.Keys
            oSubElm.SetAttribute(PropertyKey, _Classifications.Item(PropertyKey))
        Next
        oQuestion.AppendChild(oSubElm)

        'Create the question text element
        oSubElm = oDoc.CreateElement("questiontext")
        oSubElm.InnerText = Text
        oQuestion.AppendChild(oSubElm)

        'Create the question html element
        oSubElm = oDoc.CreateElement("questionhtml")
        oSubElm.InnerText = HTMLText
        oQuestion.AppendChild(oSubElm)

        oSubElm = SaveStandards(oDoc)
        oQuestion.AppendChild(oSubElm)

        oSubElm = SaveImages(oDoc)
        oQuestion.AppendChild(oSubElm)

        'Finally, Save out the answers
        If Type <> QuestionType.Numeric Then
            oSubElm = SaveAnswers(oDoc)
            oQuestion.AppendChild(oSubElm)
        Else
            oSubElm = _NumericAnswer.Save(oDoc)
            oQuestion.AppendChild(oSubElm)
        End If

        Return oQuestion

    End Function

    ''' <summary>
    ''' This is the inverse of GetQuestionTypeEnum. Unknown is written as "Unknown" and reloads as
    ''' Unknown.
    ''' </summary>
    Private Function GetQuestionTypeString() As String
        Select Case Type
            Case QuestionType.MultiChoice
                Return "MultiChoice"
            Case QuestionType.ShortAnswer
                Return "ShortAnswer"
            Case QuestionType.Essay
                Return "Essay"
            Case QuestionType.Matching
                Return "Matching"
            Case QuestionType.Numeric
                Return "Numeric"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Private Function GetBulletType() As String
        Select Case BulletType
            Case AnswerBulletType.NumericZeroBased
                Return "0"
            Case AnswerBulletType.AlphaLower
                Return "a"
            Case AnswerBulletType.AlphaUpper
                Return "A"
            Case AnswerBulletType.RomanLower
                Return "i"
            Case AnswerBulletType.RomanUpper
                Return "I"
            Case Else
                Return "1"
        End Select
    End Function

    Private Function SaveStandards(ByVal oDoc As XmlDocument) As XmlElement
        Dim oSD As XmlElement = oDoc.CreateElement("standards")
        For Each oG As Guid In _Standards.Keys
            Dim oST As XmlElement = oDoc.CreateElement("standard")
            oST.SetAttribute("id", oG.ToString)
            oST.InnerText = _Standards.Item(oG)
            oSD.AppendChild(oST)
        Next
        Return oSD
    End Function

    Private Function SaveImages(ByVal oDoc As XmlDocument) As XmlElement
        Dim oSD As XmlElement = oDoc.CreateElement("images")
        For Each oStr As String In _Images
            Dim oST As XmlElement = oDoc.CreateElement("image")
            oST.SetAttribute("filename", oStr)
            oSD.AppendChild(oST)
        Next
        Return oSD
    End Function

    Private Function SaveAnswers(ByVal oDoc As XmlDocument) As XmlElement
        Dim oAnswers As XmlElement
        oAnswers = oDoc.CreateElement("answers")
        ' The count attribute is written for the reader's benefit; LoadChildNodes does not read it
        ' and counts the answer children instead.
        oAnswers.SetAttribute("count", AnswerCount)
        oAnswers.SetAttribute("allimages", AnswersAllImages.ToString)
        Dim Answer As XmlElement
        Dim ans As QPAnswer
        For Each ans In _Answers
            Answer = ans.Save(oDoc)
            oAnswers.AppendChild(Answer)
        Next
        Return oAnswers
    End Function

End Class
