' Holds the data of a question item as answer choices, a numeric answer range and a
' classification, each built from an XmlNode and written back by its own Save into a caller's
' XmlDocument. The loading constructors read attributes and child elements by name, and Save
' writes the same names back. QPAnswer shares QPParser.m_oPath with its loader and saver so that
' image file names carry a path prefix in memory and lose it again on output.
Imports System.Xml
Imports System.Security.Cryptography

''' <summary>
''' One answer choice of a question, created empty with an index or loaded from an answer element,
''' with its text, HTML, rubric and a list of image file names.
''' </summary>
Public Class QPAnswer
#Region "Variables"
   'The index of the answer (0-3 for 4 choice question, etc )
   Private _Index As Integer
   'Is this answer correct?
   Private _IsCorrect As Boolean
   'The value to display of this answer
   Private _AnswerValue As String
   'The answer media text
   Private _Text As String
   'The HTML content for this answer
   Private _HTMLText As String
   'The answer media rubric
   Private _Rubric As String
   'A list of the images within the answer (including icons)
   Private _Images As List(Of String)
#End Region
#Region "Constructors"
   ''' <summary>
   ''' Only the index comes from the caller; every other field takes its SetDefaults value, so
   ''' AnswerValue starts as "No Value".
   ''' </summary>
   Public Sub New(ByVal AnswerIndex As Integer)
      _Index = AnswerIndex
      SetDefaults()
   End Sub
   ''' <summary>
   ''' SetDefaults must run first so the image list exists before LoadChildNodes adds to it, and so
   ''' fields with no matching child element stay at "".
   ''' </summary>
   Public Sub New(ByVal oRoot As XmlNode)
      SetDefaults()
      LoadAttributes(oRoot)
      LoadChildNodes(oRoot)
   End Sub
   Private Sub SetDefaults()
      _IsCorrect = False
      _AnswerValue = "No Value"
      _Text = ""
      _HTMLText = ""
      _Rubric = ""
      _Images = New List(Of String)
   End Sub
#End Region
#Region "Properties"
   Public ReadOnly Property Index() As Integer
      Get
         Return _Index
      End Get
   End Property
   Public Property IsCorrect() As Boolean
      Get
         Return _IsCorrect
      End Get
      Set(ByVal Value As Boolean)
         _IsCorrect = Value
      End Set
   End Property
   Public Property AnswerValue() As String
      Get
         Return _AnswerValue
      End Get
      Set(ByVal Value As String)
         _AnswerValue = Value
      End Set
   End Property
   Public Property Text() As String
      Get
         Return _Text
      End Get
      Set(ByVal Value As String)
         _Text = Value
      End Set
   End Property
   Public Property HTMLText() As String
      Get
         Return _HTMLText
      End Get
      Set(ByVal Value As String)
         _HTMLText = Value
      End Set
   End Property
   Public Property Rubric() As String
      Get
         Return _Rubric
      End Get
      Set(ByVal Value As String)
         _Rubric = Value
      End Set
   End Property
   ''' <summary>
   ''' As the default property, answer(i) returns the i-th image name; an index equal to or greater
   ''' than ImageCount returns "" instead of throwing.
   ''' </summary>
   Default Public ReadOnly Property Image(ByVal Index As Integer) As String
      Get
         If Index < _Images.Count Then
            Return _Images(Index)
         Else
            Return ""
         End If
      End Get
   End Property
   Public ReadOnly Property ImageCount() As Integer
      Get
         Return _Images.Count
      End Get
   End Property
#End Region
#Region "Image List Maintenance"
   ''' <summary>
   ''' Returns False and leaves the list unchanged when the name is already present, using the
   ''' list's case-sensitive string equality, so "A.png" and "a.png" are both kept.
   ''' </summary>
   Public Function AddImage(ByVal ImageName As String) As Boolean
      If Not _Images.Contains(ImageName) Then
         _Images.Add(ImageName)

         Return True
      End If

      Return False
   End Function
   ''' <summary>
   ''' Returns False when the name is not in the list.
   ''' </summary>
   Public Function RemoveImage(ByVal ImageName As String) As Boolean
      If _Images.Contains(ImageName) Then
         _Images.Remove(ImageName)

         Return True
      End If

      Return False
   End Function
   ''' <summary>
   ''' Later images move down by one position after removal.
   ''' </summary>
   Public Function RemoveImageAtIndex(ByVal Index As Integer) As Boolean
      If Index < _Images.Count Then
         _Images.RemoveAt(Index)

         Return True
      End If

      Return False
   End Function
#End Region
#Region "Load / Save"
   ''' <summary>
   ''' Val reads the leading numeric part of the index attribute, so "2" gives 2 and text with no
   ''' leading digits gives 0. The iscorrect text goes through VB's implicit String-to-Boolean
   ''' conversion, which accepts the "True" and "False" that Save writes. AnswerValue is derived
   ''' from correctness here, so the value attribute that Save writes is never read back. A missing
   ''' attribute makes .Value fail with a NullReferenceException.
   ''' </summary>
   Private Sub LoadAttributes(ByVal oRoot As XmlNode)
      _Index = Val(oRoot.Attributes("index").Value)
      _IsCorrect = oRoot.Attributes("iscorrect").Value

      If _IsCorrect = True Then
         _AnswerValue = "Correct"
      Else
         _AnswerValue = "Incorrect"
      End If
   End Sub
   ''' <summary>
   ''' Element names not listed are ignored, and when a name repeats, the last occurrence wins.
   ''' </summary>
   Private Sub LoadChildNodes(ByVal oRoot As XmlNode)
      Dim oNode As XmlNode
      Dim oImageNode As XmlNode

      For Each oNode In oRoot.ChildNodes
         Select Case oNode.Name
            Case "answertext"
               _Text = oNode.InnerText
            Case "answerhtml"
               _HTMLText = oNode.InnerText
            Case "rubric"
               _Rubric = oNode.InnerText
            Case "images"
               For Each oImageNode In oNode.ChildNodes
                  ' Each file name is stored with the QPParser.m_oPath prefix and with forward
                  ' slashes turned into backslashes, so images/a.png becomes m_oPath\images\a.png.
                  ' Save writes the stored name with that prefix taken off again.
                  AddImage(QPParser.m_oPath & "\" & oImageNode.Attributes("filename").Value.ToString.Replace("/", "\"))
               Next
         End Select
      Next
   End Sub
   ''' <summary>
   ''' Text, HTML and rubric children are written only when non-empty, which matches the "" left by
   ''' loading when such a child is absent.
   ''' </summary>
   Public Function Save(ByVal oDoc As XmlDocument) As XmlElement
      Dim oElement As XmlElement
      Dim oReturnElement As XmlElement

      oReturnElement = oDoc.CreateElement("answer")
      oReturnElement.SetAttribute("index", Index.ToString)
      oReturnElement.SetAttribute("iscorrect", IsCorrect.ToString)
      oReturnElement.SetAttribute("value", AnswerValue)

      If Text <> "" Then
         oElement = oDoc.CreateElement("answertext")
         oElement.InnerText = Text
         oReturnElement.AppendChild(oElement)
      End If

      If HTMLText <> "" Then
         oElement = oDoc.CreateElement("answerhtml")
         oElement.InnerText = HTMLText
         oReturnElement.AppendChild(oElement)
      End If

      If Rubric <> "" Then
         oElement = oDoc.CreateElement("rubric")
         oElement.InnerText = Rubric
         oReturnElement.AppendChild(oElement)
      End If

      If ImageCount > 0 Then
         oElement = SaveImages(oDoc)
         oReturnElement.AppendChild(oElement)
      End If

      Return oReturnElement
   End Function
   ''' <summary>
   ''' Only names that start with the m_oPath prefix have it stripped. Backslashes are not turned
   ''' back into forward slashes, so a loaded images/a.png is saved as images\a.png. The count
   ''' attribute is written but not read on load.
   ''' </summary>
   Private Function SaveImages(ByVal oDoc As XmlDocument) As XmlElement
      Dim oRoot As XmlElement
      Dim oElement As XmlElement
      Dim Image As String
      Dim Prefix As String = QPParser.m_oPath & "\"

      oRoot = oDoc.CreateElement("images")
      oRoot.SetAttribute("count", ImageCount)

      For Each Image In _Images
         oElement = oDoc.CreateElement("image")
         If Image.StartsWith(Prefix) Then
            oElement.SetAttribute("filename", Image.Substring(Prefix.Length))
         Else
            oElement.SetAttribute("filename", Image)
         End If
         oRoot.AppendChild(oElement)
      Next

      Return oRoot
   End Function
#End Region

End Class
''' <summary>
''' A numeric answer given as an accepted value and a minimum and maximum, all Doubles, plus a
''' display string.
''' </summary>
Public Class QPNumericAnswer
#Region "Variables"
   'The accepted value of the answer
   Private _AcceptedValue As Double
   'The minimum accepted value of the answer
   Private _MinValue As Double
   'The maximum accepted value of the answer
   Private _MaxValue As Double
   'The value to display of this answer
   Private _AnswerValue As String
#End Region
#Region "Constructors"
   Public Sub New()
      _AcceptedValue = 0
      _MinValue = 0
      _MaxValue = 0
      _AnswerValue = "No Value"
   End Sub
   ''' <summary>
   ''' All four attributes are required; each is converted with VB's implicit String-to-Double
   ''' conversion, so a missing attribute or non-numeric text throws.
   ''' </summary>
   Public Sub New(ByVal oRoot As XmlNode)
      _AcceptedValue = oRoot.Attributes("acceptedvalue").Value
      _MinValue = oRoot.Attributes("minimumvalue").Value
      _MaxValue = oRoot.Attributes("maximumvalue").Value
      _AnswerValue = oRoot.Attributes("value").Value
   End Sub
#End Region
#Region "Properties"
   Public Property AcceptedValue() As Double
      Get
         Return _AcceptedValue
      End Get
      Set(ByVal Value As Double)
         _AcceptedValue = Value
      End Set
   End Property
   Public Property MinValue() As Double
      Get
         Return _MinValue
      End Get
      Set(ByVal Value As Double)
         _MinValue = Value
      End Set
   End Property
   Public Property MaxValue() As Double
      Get
         Return _MaxValue
      End Get
      Set(ByVal Value As Double)
         _MaxValue = Value
      End Set
   End Property
   Public Property AnswerValue() As String
      Get
         Return _AnswerValue
      End Get
      Set(ByVal Value As String)
         _AnswerValue = Value
      End Set
   End Property
#End Region
#Region "Load / Save"
   ''' <summary>
   ''' Writes the same four attribute names the XmlNode constructor reads, with the Doubles
   ''' formatted by ToString.
   ''' </summary>
   Public Function Save(ByVal oDoc As XmlDocument) As XmlElement
      Dim oRoot As XmlElement

      oRoot = oDoc.CreateElement("numericanswer")
      oRoot.SetAttribute("acceptedvalue", _AcceptedValue.ToString)
      oRoot.SetAttribute("minimumvalue", _MinValue.ToString)
      oRoot.SetAttribute("maximumvalue", _MaxValue.ToString)
      oRoot.SetAttribute("value", _AnswerValue.ToString)

      Return oRoot
   End Function
#End Region
End Class
''' <summary>
''' Seven string attributes that classify a question, held as text with no conversion or validation.
''' </summary>
Public Class QPClassification
#Region "Variables"
   Private _Subject As String
   Private _PValue As String
   Private _GradeLevel As String
   Private _Strand As String
   Private _Type As String
   Private _Difficulty As String
   Private _Blooms As String
#End Region
#Region "Constructors"
   Public Sub New()
      SetDefaults()
   End Sub
   ''' <summary>
   ''' SetDefaults is not called here because every field is assigned from a required attribute; any
   ''' missing one makes .Value fail with a NullReferenceException.
   ''' </summary>
   Public Sub New(ByVal oRoot As XmlNode)
      _Subject = oRoot.Attributes("subject").Value
      _PValue = oRoot.Attributes("pvalue").Value
      _GradeLevel = oRoot.Attributes("gradelevel").Value
      _Strand = oRoot.Attributes("strand").Value
      _Type = oRoot.Attributes("type").Value
      _Difficulty = oRoot.Attributes("difficulty").Value
      _Blooms = oRoot.Attributes("blooms").Value
   End Sub
   Private Sub SetDefaults()
      _Subject = ""
      _PValue = ""
      _GradeLevel = ""
      _Strand = ""
      _Type = ""
      _Difficulty = ""
      _Blooms = ""
   End Sub
#End Region
#Region "Properties"
   Public Property Subject() As String
      Get
         Return _Subject
      End Get
      Set(ByVal Value As String)
         _Subject = Value
      End Set
   End Property
   Public Property PValue() As String
      Get
         Return _PValue
      End Get
      Set(ByVal Value As String)
         _PValue = Value
      End Set
   End Property
   Public Property GradeLevel() As String
      Get
         Return _GradeLevel
      End Get
      Set(ByVal Value As String)
         _GradeLevel = Value
      End Set
   End Property
   Public Property Strand() As String
      Get
         Return _Strand
      End Get
      Set(ByVal Value As String)
         _Strand = Value
      End Set
   End Property
   ''' <summary>
   ''' Brackets are needed because Type is a VB keyword.
   ''' </summary>
   Public Property [Type]() As String
      Get
         Return _Type
      End Get
      Set(ByVal Value As String)
         _Type = Value
      End Set
   End Property
   Public Property Difficulty() As String
      Get
         Return _Difficulty
      End Get
      Set(ByVal Value As String)
         _Difficulty = Value
      End Set
   End Property
   Public Property Blooms() As String
      Get
         Return _Blooms
      End Get
      Set(ByVal Value As String)
         _Blooms = Value
      End Set
   End Property
#End Region
#Region "Load / Save"
   ''' <summary>
   ''' All seven attributes are written even when empty, so the element this returns always has
   ''' every attribute the XmlNode constructor requires.
   ''' </summary>
   Public Function Save(ByVal oDoc As XmlDocument) As XmlElement
      Dim oRoot As XmlElement

      oRoot = oDoc.CreateElement("classification")
      oRoot.SetAttribute("subject", Subject)
      oRoot.SetAttribute("pvalue", PValue)
      oRoot.SetAttribute("gradelevel", GradeLevel)
      oRoot.SetAttribute("strand", Strand)
      oRoot.SetAttribute("type", [Type])
      oRoot.SetAttribute("difficulty", Difficulty)
      oRoot.SetAttribute("blooms", Blooms)

      Return oRoot
   End Function
#End Region
End Class
