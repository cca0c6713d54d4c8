Imports System.IO.Compression
Imports System.Security.Cryptography
Imports QPData

' Each test makes a small .tqz bundle, then opens it through QPParser.OpenIt as 014's importer
' does: OpenIt shows the open dialog, and xdotool types the bundle's path into it.
Public Class QPDataTests
    Implements IDisposable

    Private Const Filter As String = "Question List (*.tqz)|*.tqz"
    Private Const G1 As String = "11111111-1111-1111-1111-111111111111"
    Private Const S1 As String = "22222222-2222-2222-2222-222222222222"
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "qp-" & Guid.NewGuid().ToString("N"))

    Private Shared ReadOnly Questions As String =
        "<questionlist><questions>" &
        "<question id=""" & G1 & """ type=""MultiChoice"" bullettype=""A"" groupid=""0"" correctvalue=""1"" incorrectvalue=""0"" isimage=""False"" multiresponse=""1"">" &
        "<classification subject=""Science"" /><questiontext>Which shape is round?</questiontext>" &
        "<questionhtml>&lt;p&gt;Which shape is round? &lt;img src=""images/shape.png""&gt;&lt;/p&gt;</questionhtml>" &
        "<standards><standard id=""" & S1 & """>Geometry 1</standard></standards>" &
        "<answers allimages=""False""><answer index=""0"" iscorrect=""True""><answertext>Circle</answertext><answerhtml>&lt;b&gt;Circle&lt;/b&gt;</answerhtml></answer>" &
        "<answer index=""1"" iscorrect=""False""><answertext>Square</answertext><answerhtml>Square</answerhtml></answer></answers></question>" &
        "<question type=""Numeric"" bullettype=""1"" correctvalue=""2"" incorrectvalue=""0"" isimage=""False"" multiresponse=""1"">" &
        "<questiontext>How much is 6 x 7?</questiontext><questionhtml>How much is 6 x 7?</questionhtml>" &
        "<numericanswer acceptedvalue=""42"" minimumvalue=""41"" maximumvalue=""43"" value=""Correct"" /></question>" &
        "<question type=""Essay"" bullettype=""a"" correctvalue=""1"" incorrectvalue=""0"" isimage=""True"" multiresponse=""3"">" &
        "<questiontext>Describe a circle.</questiontext><questionhtml>Describe a circle.</questionhtml></question>" &
        "</questions><groups><group id=""33333333-3333-3333-3333-333333333333"" name=""Unit 1"" /></groups></questionlist>"

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Dir) Then Directory.Delete(Dir, True)
    End Sub

    ' Makes a bundle from (entry name, contents) pairs and opens it through the dialog.
    Private Function OpenBundle(workDir As String, ParamArray entries As String()) As QPParser
        Directory.CreateDirectory(Dir)
        Dim tqz As String = Path.Combine(Dir, "bundle.tqz")
        If File.Exists(tqz) Then File.Delete(tqz)
        Using z As ZipArchive = ZipFile.Open(tqz, ZipArchiveMode.Create)
            For i As Integer = 0 To entries.Length - 1 Step 2
                Using w As New StreamWriter(z.CreateEntry(entries(i)).Open())
                    w.Write(entries(i + 1))
                End Using
            Next
        End Using
        Return OpenWithDialog(workDir, "type --delay 20 '" & tqz & "'; xdotool key Return")
    End Function

    Private Function OpenWithDialog(workDir As String, xdotoolArgs As String) As QPParser
        ' Waits for an open dialog that was not on the screen before, then types into it.
        Dim psi As New ProcessStartInfo("sh", "-c ""s='xdotool search --onlyvisible --name ^Open$'; b=$($s 2>/dev/null); b=${b:-x}; for i in $(seq 40); do n=$($s 2>/dev/null | grep -vxF \""$b\""); [ -n \""$n\"" ] && break; sleep 0.5; done; sleep 1; xdotool " & xdotoolArgs & """")
        psi.UseShellExecute = False
        Process.Start(psi)
        Dim p As New QPParser
        p.OpenIt(Filter, workDir)
        Windows.Forms.Application.DoEvents()
        Return p
    End Function

    <Fact>
    Public Sub OpenMovesImagesIntoWorkingFolderAndFindsQuestionData()
        Dim work As String = Path.Combine(Dir, "work") & "\"
        Dim p As QPParser = OpenBundle(work, "images/shape.png", "PNG", "QuestionData.xml", Questions)
        Try
            Assert.EndsWith("\QuestionData.xml", p.m_ofilename)
            Assert.True(File.Exists(p.m_ofilename))
            Assert.Equal("PNG", File.ReadAllText(work & "images\shape.png"))
            Assert.False(File.Exists(QPParser.m_oPath & "\images\shape.png"))
        Finally
            p.CloseIt()
        End Try
        Assert.False(Directory.Exists(QPParser.m_oPath))
    End Sub

    <Fact>
    Public Sub CancelledDialogOpensNothing()
        Dim p As QPParser = OpenWithDialog(Nothing, "key Escape")
        Assert.Equal("", p.m_ofilename)
        p.CloseIt()
    End Sub

    <Fact>
    Public Sub ParseConvertsEachQuestionKindToItsSlide()
        Dim p As QPParser = OpenBundle(Nothing, "QuestionData.xml", Questions, "images/shape.png", "PNG")
        Try
            Assert.Equal(QPParser.QPError.success, p.ParseIt())
            Assert.Equal(3, p.QuestionListSlides.Count)
            Dim mc As QPParser.TPSlide = p.QuestionListSlides(0)
            Assert.Equal(G1, mc.QID)
            Assert.Equal("Q", mc.SType)
            Assert.Equal("<p>Which shape is round? [IMAGE]</p>", mc.QuesText)
            Assert.Equal("Which shape is round?", mc.QuesAlias)
            Assert.Equal("PNG", File.ReadAllText(mc.QuesFileName))
            Assert.Equal("Geometry 1|slsh|" & S1 & "|smicln|", mc.StandardsString)
            Assert.Equal(2, mc.AnswerCount)
            Assert.Equal({"<b>Circle</b>", "Square"}, mc.AnsText.ToArray())
            Assert.Equal({"Circle", "Square"}, mc.AnsAlias.ToArray())
            Assert.Equal({"Correct", "Incorrect"}, mc.AnsValue.ToArray())
            Dim num As QPParser.TPSlide = p.QuestionListSlides(1)
            Assert.Equal("N", num.SType)
            Assert.Equal(0, num.AnswerCount)
            Assert.Null(num.QuesFileName)
            Dim essay As QPParser.TPSlide = p.QuestionListSlides(2)
            Assert.Equal("E", essay.SType)
            Assert.Equal("F", essay.QuesImagePos)
            Assert.Equal(3, essay.MultiResponse)
        Finally
            p.CloseIt()
        End Try
    End Sub

    <Fact>
    Public Sub SecureFileIsDecryptedWithTheParserKeys()
        Dim p As New QPParser
        Dim plain As Byte() = Text.Encoding.UTF8.GetBytes(Questions)
        Dim cipher As Byte()
        Using aes As New RijndaelManaged, enc As ICryptoTransform = aes.CreateEncryptor(p.kKEY, p.kIV)
            cipher = enc.TransformFinalBlock(plain, 0, plain.Length)
        End Using
        p = OpenBundle(Nothing, "QuestionData.xml", "<securefile type=""TurningPoint Question File"">" & Convert.ToBase64String(cipher) & "</securefile>")
        Try
            Assert.Equal(QPParser.QPError.success, p.ParseIt())
            Assert.Equal(3, p.QuestionListSlides.Count)
            Assert.Equal("Describe a circle.", CType(p.QuestionListSlides(2), QPParser.TPSlide).QuesAlias)
        Finally
            p.CloseIt()
        End Try
    End Sub

    <Fact>
    Public Sub SaveWritesQuestionAndAnswersThatLoadBack()
        Dim p As QPParser = OpenBundle(Nothing, "QuestionData.xml", Questions)
        Try
            p.ParseIt()
            Dim doc As New XmlDocument
            Dim saved As XmlElement = p.QuestionList(0).Save(doc)
            Assert.Equal(G1, saved.GetAttribute("id"))
            Assert.Equal("MultiChoice", saved.GetAttribute("type"))
            Assert.Equal("A", saved.GetAttribute("bullettype"))
            Assert.Equal("Science", saved.SelectSingleNode("classification/@subject").Value)
            Assert.Equal("True", saved.SelectSingleNode("answers/answer[1]/@iscorrect").Value)
            Assert.Equal("Correct", saved.SelectSingleNode("answers/answer[1]/@value").Value)
            Assert.Equal("<b>Circle</b>", saved.SelectSingleNode("answers/answer[1]/answerhtml").InnerText)
            Dim back As QPQuestion = p.GetQuestionAttributes(saved)
            back.LoadChildNodes(saved)
            Assert.Equal(QuestionType.MultiChoice, back.Type)
            Assert.Equal("Which shape is round?", back.Text)
            Assert.Equal(2, back.AnswerCount)
            Assert.True(back.Answer(0).IsCorrect)
            Assert.Equal("Square", back.Answer(1).Text)
            Assert.Equal("42", p.QuestionList(1).Save(doc).SelectSingleNode("numericanswer/@acceptedvalue").Value)
        Finally
            p.CloseIt()
        End Try
    End Sub

    <Fact>
    Public Sub QuestionHtmlGivesOneMarkerAndImagePerImageTag()
        ' The letters img in the text, and the same picture twice.
        QPParser.m_oPath = Dir
        Dim doc As New XmlDocument
        doc.LoadXml("<question type=""MultiChoice"" bullettype=""A"" correctvalue=""1"" incorrectvalue=""0"" isimage=""False"" multiresponse=""1"" complexanswers=""True"">" &
                    "<questiontext>Which img is round?</questiontext>" &
                    "<questionhtml>&lt;p&gt;Which img is round? &lt;img src=""images/c.png""&gt; or &lt;img src=""images/c.png""&gt;&lt;/p&gt;</questionhtml></question>")
        Dim p As New QPParser
        Dim q As QPQuestion = p.GetQuestionAttributes(doc.DocumentElement)
        q.LoadChildNodes(doc.DocumentElement)
        Assert.Equal("<p>Which img is round? [IMAGE] or [IMAGE]</p>", q.HTMLText)
        Assert.Equal(2, q.ImageCount)
        Assert.Equal(Dir & "\images\c.png", q.Image(1))
        Assert.Equal("True", q.Save(doc).GetAttribute("complexanswers"))
    End Sub

    <Fact>
    Public Sub AnswerImagesKeepTheirNamesThroughSaveAndLoad()
        QPParser.m_oPath = Dir
        Dim doc As New XmlDocument
        doc.LoadXml("<answer index=""0"" iscorrect=""True""><answertext>Circle</answertext><images count=""1""><image filename=""images/c.png"" /></images></answer>")
        Dim saved As XmlElement = New QPAnswer(doc.DocumentElement).Save(doc)
        Assert.Equal("images\c.png", saved.SelectSingleNode("images/image/@filename").Value)
        Assert.Equal(Dir & "\images\c.png", New QPAnswer(saved).Image(0))
    End Sub

    <Fact>
    Public Sub BadBundlesGiveTheirErrors()
        Dim cases As New List(Of Tuple(Of QPParser.QPError, String()))
        cases.Add(Tuple.Create(QPParser.QPError.flnf, New String() {"questions.xml", Questions}))
        cases.Add(Tuple.Create(QPParser.QPError.Random, New String() {"QuestionData.xml", "<questionlist><questions>"}))
        cases.Add(Tuple.Create(QPParser.QPError.flcorrupt, New String() {"QuestionData.xml", "<questionlist><questions /></questionlist>"}))
        cases.Add(Tuple.Create(QPParser.QPError.flcorrupt, New String() {"QuestionData.xml", "<securefile type=""Other File"">AAAA</securefile>"}))
        For Each c In cases
            Dim p As QPParser = OpenBundle(Nothing, c.Item2)
            Try
                Assert.Equal(c.Item1, p.ParseIt())
            Finally
                p.CloseIt()
            End Try
        Next
        Assert.Equal(QPParser.QPError.QP_FileNotFound, QPParser.QPError.flnf)
        Assert.Equal(QPParser.QPError.QP_NoQuestions, QPParser.QPError.flcorrupt)
    End Sub
End Class
