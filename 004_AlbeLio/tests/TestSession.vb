Imports System.IO.Compression
Imports System.Xml

''' <summary>
''' A small session as the add-in writes it (TPSession.xml in a .tpz): four participants in the
''' groups Red (Ann, Cid) and Blue (Bob, Dee), a demographic question, two graded multiple-choice
''' questions with the standards Math and Geography, a short-answer question, a moment-to-moment
''' question, a comparative link (question 3 to question 2), one participant comment and a
''' priority ranking table.
''' </summary>
Public Module TestSession

    Public Const SessionXml As String =
"<session id=""0123456789ABCDEF0123456789ABCDEF"" name=""Quiz"" application=""TurningPoint"" xmlversion=""2008"">
  <participantlist plistversion=""2008"" name=""Class"">
    <headeritems count=""5"">
      <item type=""field"">Device ID</item>
      <item type=""field"">Last Name</item>
      <item type=""field"">First Name</item>
      <item type=""group"" checked=""True"">Red</item>
      <item type=""group"" checked=""True"">Blue</item>
    </headeritems>
    <participants count=""4"">
      <participant id=""10A001""><lastname>Adams</lastname><firstname>Ann</firstname><group name=""Red"">True</group></participant>
      <participant id=""10A002""><lastname>Brown</lastname><firstname>Bob</firstname><group name=""Blue"">True</group></participant>
      <participant id=""10A003""><lastname>Clark</lastname><firstname>Cid</firstname><group name=""Red"">True</group></participant>
      <participant id=""10A004""><lastname>Davis</lastname><firstname>Dee</firstname><group name=""Blue"">True</group></participant>
    </participants>
  </participantlist>
  <questions count=""5"">
    <question slideid=""S1"" id=""1"" order=""1"" value=""1"" type=""D"" demo=""True"" anonymous=""False"" zerobased=""False"" cvalue=""0"" ivalue=""0"">
      <text>Gender?</text><alias>Gender</alias>
      <answers count=""2"">
        <answer value=""""><text>Male</text><alias></alias></answer>
        <answer value=""""><text>Female</text><alias></alias></answer>
      </answers>
      <responses starttime=""0"" endtime=""100"">
        <response id=""10A001"" time=""10"" points=""0"">1</response>
        <response id=""10A002"" time=""12"" points=""0"">2</response>
        <response id=""10A003"" time=""14"" points=""0"">1</response>
        <response id=""10A004"" time=""16"" points=""0"">2</response>
      </responses>
    </question>
    <question slideid=""S2"" id=""2"" order=""2"" value=""1"" type=""Q"" demo=""False"" anonymous=""False"" zerobased=""False"" cvalue=""10"" ivalue=""0"">
      <text>2 + 2 = ?</text><alias>Sum</alias>
      <answers count=""3"">
        <answer value=""0""><text>3</text><alias></alias></answer>
        <answer value=""1""><text>4</text><alias></alias></answer>
        <answer value=""0""><text>5</text><alias></alias></answer>
      </answers>
      <responses starttime=""0"" endtime=""100"">
        <response id=""10A001"" time=""20"" points=""10"">2</response>
        <response id=""10A002"" time=""22"" points=""10"">2</response>
        <response id=""10A003"" time=""24"" points=""0"">1</response>
        <response id=""10A004"" time=""26"" points=""0"">3</response>
      </responses>
      <standards count=""1""><standard>Math</standard></standards>
    </question>
    <question slideid=""S3"" id=""3"" order=""3"" value=""1"" type=""Q"" demo=""False"" anonymous=""False"" zerobased=""False"" cvalue=""10"" ivalue=""0"">
      <text>Capital of France?</text><alias>Capital</alias>
      <answers count=""2"">
        <answer value=""1""><text>Paris</text><alias></alias></answer>
        <answer value=""0""><text>Rome</text><alias></alias></answer>
      </answers>
      <responses starttime=""0"" endtime=""100"">
        <response id=""10A001"" time=""30"" points=""10"">1</response>
        <response id=""10A002"" time=""32"" points=""0"">2</response>
        <response id=""10A003"" time=""34"" points=""10"">1</response>
      </responses>
      <standards count=""1""><standard>Geography</standard></standards>
    </question>
    <question slideid=""S4"" id=""4"" order=""4"" value=""1"" type=""F"" demo=""False"" anonymous=""False"" zerobased=""False"" numericresponse=""False"" cvalue=""10"" ivalue=""0"">
      <keywords value=""1"">blue</keywords>
      <text>Color of the sky?</text><alias>Sky</alias>
      <answers count=""0""></answers>
      <responses starttime=""0"" endtime=""100"">
        <response id=""10A001"" time=""40"" points=""10"">blue</response>
        <response id=""10A002"" time=""42"" points=""0"">green</response>
        <response id=""10A004"" time=""44"" points=""10"">blue</response>
      </responses>
    </question>
    <question slideid=""S5"" id=""5"" order=""5"" value=""1"" type=""M"" demo=""False"" anonymous=""False"" zerobased=""False"" cvalue=""0"" ivalue=""0"">
      <text>How clear is the talk?</text><alias>Clarity</alias>
      <answers count=""0""></answers>
      <responses starttime=""0"" endtime=""100"">
        <m2mdata counter=""1234"" denominator=""20"">&#9;1.5&#9;2&#9;3</m2mdata>
      </responses>
    </question>
  </questions>
  <standards count=""2""><standard>Math</standard><standard>Geography</standard></standards>
  <comparativelinks count=""1""><comparativelink slideid=""S3"" linktoslideid=""S2"" /></comparativelinks>
  <ranking>
    <group id=""R1"" scale=""10"">
      <xtitle>Importance</xtitle><ytitle></ytitle><ztitle></ztitle>
      <items count=""2""><item x=""7"" y=""0"" z=""0"">Price</item><item x=""4"" y=""0"" z=""0"">Speed</item></items>
    </group>
  </ranking>
  <userfeedback count=""1""><feedback id=""10A002"" time=""35"">Please repeat the question</feedback></userfeedback>
</session>"

    ''' <summary>Writes the session as a .tpz made by a zip tool (System.IO.Compression).</summary>
    Public Sub WriteTpz(ByVal TpzPath As String)
        Directory.CreateDirectory(Path.GetDirectoryName(TpzPath))
        If File.Exists(TpzPath) Then File.Delete(TpzPath)
        Using zip As ZipArchive = ZipFile.Open(TpzPath, ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("TPSession.xml").Open())
                w.Write(SessionXml)
            End Using
        End Using
    End Sub

End Module
